#!/usr/bin/env bash
# The system's commands: ./run.sh build | database | server | client | test
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1
PORT="${HERO_PORT:-8080}"

case "${1:-}" in
  build)
    dotnet build HERO.slnx -c Debug -nologo -v minimal
    ;;
  database)
    # PostgreSQL with the site's database herocms and an FMS's database herofms (the same schema), each made anew from the
    # schema whenever the schema changes
    pg_ctlcluster 15 main start 2>/dev/null || true
    sql() { su postgres -c "psql -tAc \"$1\""; }
    sql "SELECT 1 FROM pg_roles WHERE rolname = 'hero'" | grep -q 1 || sql "CREATE ROLE hero LOGIN PASSWORD 'hero'" >/dev/null
    files="001_HeroWebService/db/schema.sql $(ls 001_HeroWebService/db/*.sql | grep -v /schema.sql || true)"
    sum="$(md5sum < 001_HeroWebService/db/schema.sql | cut -c1-32) $(cat $files | md5sum | cut -c1-32)"
    run() { for f in $files; do PGOPTIONS="-c client_min_messages=warning" PGPASSWORD=hero psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U hero -d $db -f "$f" || return 1; done; }
    for db in herocms herofms; do
      # the same schema: the other files run again on the data (they are re-runnable); else, or when that fails, anew
      was="$(sql "SELECT shobj_description(oid, 'pg_database') FROM pg_database WHERE datname = '$db'")"
      if [ "$was" != "$sum" ]; then
        if [ "${was% *}" != "${sum% *}" ] || ! files="${files#* }" run 2>/dev/null; then
          sql "DROP DATABASE IF EXISTS $db WITH (FORCE)" >/dev/null
          su postgres -c "createdb -O hero $db"
          run
        fi
        sql "COMMENT ON DATABASE $db IS '$sum'" >/dev/null
      fi
    done
    ;;
  server)
    "$0" database
    cd 001_HeroWebService/src/bin && exec mono HeroHost.exe "$PORT"
    ;;
  client)
    if [ -n "${DISPLAY:-}" ]; then mono 002_PelreNex/src/bin/Debug/PelreNex.exe
    else xvfb-run -a mono 002_PelreNex/src/bin/Debug/PelreNex.exe; fi
    ;;
  test)
    # not shadow-copied, so that the stand-in libraries beside the tests (stubs/*.c) are found; a native crash of Mono's
    # libraries ends the run at once (no gdb backtrace, whose fork can hang on the crashed heap's lock)
    MONO_DEBUG=no-gdb-backtrace timeout 900 xvfb-run -a mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe tests/bin/Tests.dll -parallel none -noshadow
    ;;
  *) echo "usage: $0 build|database|server|client|test" >&2; exit 2 ;;
esac
