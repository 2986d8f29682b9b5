#!/usr/bin/env bash
# Builds the whole solution, starts the database (db/setup.sh) and a display,
# and runs every test project under Mono. Ends with "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build PDV.slnx -nologo -v q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
# Every run starts from the seed: no test meets rows that an earlier run left.
[ -x db/setup.sh ] && { db/setup.sh --reload || { echo "0 passed, 1 failed"; exit 1; }; }
# Windows keeps the user's proxy choice under Internet Settings, which Procedures.Get_Proxy reads
# before the NFS-e, boleto and GNRE services; Mono's registry starts without it: no proxy.
reg="$HOME/.mono/registry/CurrentUser/software/microsoft/windows/currentversion/internet settings"
[ -f "$reg/values.xml" ] || { mkdir -p "$reg"; echo '<values><value name="ProxyEnable" type="int">0</value></values>' > "$reg/values.xml"; }
# -noreset: the server does not reset when a test process, its last client, exits (a process
# connecting meanwhile would be refused).
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :99 -screen 0 1280x1024x24 -noreset >/dev/null 2>&1 &
  export DISPLAY=:99
  sleep 1
fi
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
passed=0; failed=0
# A run that ends with no results (Mono itself crashed, as libgdiplus' font release now and then
# does, "double free or corruption", and then hangs) runs once more; failed tests are not rerun.
# The second run starts from the database as the first found it (the crashed one left its rows).
pg() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- psql -X -q -p 5432 -d postgres "$@"; else sudo -u postgres psql -X -q -p 5432 -d postgres "$@"; fi; }
run() {
  for try in 1 2; do
    if [ $try = 1 ]; then pg -c "DROP DATABASE IF EXISTS pdv_before" -c "CREATE DATABASE pdv_before OWNER pdv TEMPLATE pdv" >/dev/null 2>&1
    elif [ -n "$(pg -tAc "SELECT 1 FROM pg_database WHERE datname = 'pdv_before'")" ]; then
      pg -c "DROP DATABASE pdv WITH (FORCE)" -c "ALTER DATABASE pdv_before RENAME TO pdv" && db/setup.sh >/dev/null
    fi
    xml=$(mktemp)
    timeout -k 30 300 mono "$runner" "$@" -noshadow -xml "$xml" || true
    p=$(grep -o 'passed="[0-9]*"' "$xml" | head -1 | tr -dc 0-9); f=$(grep -o 'failed="[0-9]*"' "$xml" | head -1 | tr -dc 0-9)
    e=$(grep -o 'errors="[0-9]*"' "$xml" | head -1 | tr -dc 0-9)
    [ -n "$p" ] && break
    rm -f "$xml"
  done
  [ -n "$p" ] || { p=0; f=1; }
  passed=$((passed + p)); failed=$((failed + ${f:-0} + ${e:-0}))
  rm -f "$xml"
}
for dll in tests/*/bin/Debug/net48/*.Tests.dll; do
  [ -f "$dll" ] || continue
  case "$dll" in
    # Each class of prjPDV.Tests starts the program in a process of its own, as a user starts it:
    # the program's statics and Mono's WinForms live for the whole process.
    */prjPDV.Tests.dll)
      for c in $(sed -n 's/^Public Class \([A-Za-z]*Tests\)$/\1/p' tests/prjPDV.Tests/*.vb); do run "$dll" -class "prjPDV.Tests.$c"; done ;;
    *) run "$dll" ;;
  esac
done
echo "$passed passed, $failed failed"
[ "$failed" = 0 ] && [ "$passed" -gt 0 ]
