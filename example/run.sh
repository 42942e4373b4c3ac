#!/usr/bin/env bash
# Starts the example against the sample database, installing and setting up what it needs first.
# It opens its form on $DISPLAY; with no display set it runs under Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
bash db/setup.sh
export ODBCINI="$PWD/db/odbc.ini"
dotnet build example/Example.vbproj -nologo -v q
[ -n "${DISPLAY:-}" ] || set -- xvfb-run -a
exec "$@" mono example/bin/Debug/net48/Example.exe gxuser gxpass
