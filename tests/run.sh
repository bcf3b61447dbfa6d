#!/usr/bin/env bash
# Builds everything, starts the two stand-ins with their sample data, and runs the tests under Xvfb.
set -eu
cd "$(dirname "$0")/.."
export LC_ALL=C.UTF-8
dotnet build tests/Pruebas.vbproj -nologo -v q
dotnet build stubs/sqlserver -nologo -v q
pkill -f SqlServerStandIn 2>/dev/null || true
bash stubs/ldap/start.sh
dotnet stubs/sqlserver/bin/Debug/net10.0/SqlServerStandIn.dll > /tmp/sqlserver-standin.log 2>&1 &
sql=$!
trap "kill $sql 2>/dev/null; pkill -x slapd || true" EXIT
for i in $(seq 60); do (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null && break; sleep 1; done
runner=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" tests/bin/Debug/net48/Pruebas.dll | tee /tmp/pruebas.log
total=$(sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\).*/\1 \2 \3/p' /tmp/pruebas.log)
set -- $total
echo "$(($1 - $2 - $3)) passed, $(($2 + $3)) failed"
[ "$(($2 + $3))" = 0 ] && [ "$1" -gt 0 ]
