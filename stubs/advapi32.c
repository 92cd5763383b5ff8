/* Stand-in for Windows' advapi32.dll LogonUser (PelreNex LogOn.vb Declare), built as libadvapi32.so,
   which Mono loads for "advapi32.dll": there is no Windows sign-in service here, so every sign-in is
   refused (FALSE) and no token is handed out. */
int LogonUser(void) { return 0; }
