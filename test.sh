#!/bin/bash
# Builds everything, starts the SQL Server stand-in on a fresh database and runs the tests under Xvfb.
set -e
cd "$(dirname "$0")"
dotnet build TalbeRix.slnx -nologo -v q
PORT=${TALBERIX_PORT:-14333}
WORK=$(mktemp -d)
mono stubs/SqlServer/bin/Debug/net48/SqlServerStandIn.exe "$PORT" "$WORK/test.db" src/TalbeRix.sql > "$WORK/server.log" 2>&1 &
SERVER=$!
trap 'kill $SERVER 2>/dev/null; rm -rf "$WORK"' EXIT
for i in $(seq 1 100); do grep -q listening "$WORK/server.log" && break; sleep 0.2; done
export TMPDIR="$WORK"
export TALBERIX_CONNECTION="Data Source=127.0.0.1,$PORT;Initial Catalog=TalbeRix;User ID=sa;Password=standin"
RUNNER=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')nunit.consolerunner/3.22.0/tools/nunit3-console.exe
STATUS=0
timeout 1200 xvfb-run -a mono "$RUNNER" tests/bin/Debug/net48/Tests.dll --inprocess --noheader --result="$WORK/result.xml" || STATUS=$?
grep -o '<test-run [^>]*>' "$WORK/result.xml" | sed -E 's/.* passed="([0-9]+)" failed="([0-9]+)".*/\1 passed, \2 failed/'
exit $STATUS
