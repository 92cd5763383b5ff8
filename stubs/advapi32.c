/* Stand-in for Windows' advapi32.dll LogonUser (PelreNex LogOn.vb Declare), built as libadvapi32.so,
   which Mono loads for "advapi32.dll": there is no Windows sign-in service here, so a user of this machine
   signs in with its own password (the shadow file's hash, read as root); the token handed out is the
   user's uid, which Mono's WindowsIdentity takes on Unix. The domain is not looked at. */
#include <crypt.h>
#include <pwd.h>
#include <shadow.h>
#include <string.h>

int LogonUser(const char *user, const char *domain, const char *password, int type, int provider, long *token)
{
    struct spwd *sp = getspnam(user);
    struct passwd *pw = getpwnam(user);
    const char *hash;

    if (sp == NULL || pw == NULL || password == NULL) return 0;
    hash = crypt(password, sp->sp_pwdp);
    if (hash == NULL || strcmp(hash, sp->sp_pwdp) != 0) return 0;
    *token = pw->pw_uid;
    return 1;
}
