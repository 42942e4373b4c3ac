#!/usr/bin/env bash
# Installs what a clean machine lacks, sets up the sample database, builds, and runs the tests
# under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
bash db/setup.sh
export ODBCINI="$PWD/db/odbc.ini"
dotnet build tests/GXSelector.Tests.vbproj -nologo -v q
runner="$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: *//')/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
xvfb-run -a mono "$runner" tests/bin/Debug/net48/GXSelector.Tests.dll -noappdomain | tee /tmp/gxselector-tests.log
# The summary as a plain closing line: "N passed, N failed".
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' /tmp/gxselector-tests.log |
    awk '{ print "tests: " $1 - $2 - $3 - $4 " passed, " $2 + $3 " failed, " $4 " skipped" }'
