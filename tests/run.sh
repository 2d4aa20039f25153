#!/usr/bin/env bash
# Builds and runs the tests: starts the stand-in database with the sample data (reloaded),
# and Xvfb when there is no display, then `dotnet test` under Mono.
set -euo pipefail
cd "$(dirname "$0")/.."

bash stubs/dbserver/start-db.sh --reset
if [ -z "${DISPLAY:-}" ]; then
    Xvfb :97 -screen 0 1280x1024x24 >/dev/null 2>&1 &
    export DISPLAY=:97
    sleep 1
fi
export LANG=ja_JP.UTF-8 DOTNET_CLI_UI_LANGUAGE=en

set +e
dotnet test tests/Payables.Tests 2>&1 | tee /tmp/payables-test.log
rc=${PIPESTATUS[0]}
set -e
# The plain closing line: "N passed, N failed".
sed -nE 's/.*Failed: +([0-9]+), Passed: +([0-9]+).*/\2 passed, \1 failed/p' /tmp/payables-test.log | tail -1
exit $rc
