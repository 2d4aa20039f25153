#!/usr/bin/env bash
# Builds and runs the tests: starts the stand-in database with the sample data (reloaded),
# and Xvfb with a window manager (openbox, as on a desktop) when there is no display, then
# `dotnet test` under Mono.
set -euo pipefail
cd "$(dirname "$0")/.."

bash stubs/dbserver/start-db.sh --reset
if [ -z "${DISPLAY:-}" ]; then
    Xvfb :97 -screen 0 1280x1024x24 >/dev/null 2>&1 &
    export DISPLAY=:97
    sleep 1
    openbox >/dev/null 2>&1 &
fi
export LANG=ja_JP.UTF-8 DOTNET_CLI_UI_LANGUAGE=en
# F6 prints to the default printer: a PDF printer of CUPS (cups-pdf).
pgrep -x cupsd >/dev/null || cupsd
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E
lpadmin -d PDF

dotnet build -nologo -v q tests/Payables.Tests
dotnet build -nologo -v q stubs/LegacySystem/LegacySystem.vbproj
out=tests/Payables.Tests/bin/Debug/net48
set +e
mono "$out/xunit.console.exe" "$out/Payables.Tests.dll" -parallel none -noshadow 2>&1 | tee /tmp/payables-test.log
rc=${PIPESTATUS[0]}
set -e
# The plain closing line: "N passed, N failed". A run that ends without the runner's summary
# (the program's End stops the process) fails.
summary=$(sed -nE 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+).*/\1 \3/p' /tmp/payables-test.log | tail -1)
[ -n "$summary" ] || { echo "0 passed, 1 failed: the test run ended without its summary"; exit 1; }
read -r total failed <<< "$summary"
echo "$((total - failed)) passed, $failed failed"
exit $rc
