#!/usr/bin/env bash
# Starts Payables with what it needs from stubs/: the database server (schema and sample data),
# the Z: share folders and the legacy system's stand-in, in the working folder run/.
# Uses the user's display, or Xvfb :99 when there is none.
set -euo pipefail
top="$(cd "$(dirname "$0")" && pwd)"
cd "$top"

dotnet build -v q -nologo src/Payables.vbproj >/dev/null
dotnet build -v q -nologo stubs/LegacySystem/LegacySystem.vbproj >/dev/null
bash stubs/dbserver/start-db.sh

mkdir -p run 'run/Z:\SIIRE\SETTING' 'run/Z:\SIIRE\GETDATA'
cd run
export LANG=ja_JP.UTF-8
if [ -z "${DISPLAY:-}" ]; then
    Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 &
    export DISPLAY=:99
    sleep 1
fi

mono "$top/stubs/LegacySystem/bin/Debug/LegacySystem.exe" "$top/src/bin/Debug/INI/初期設定.xml" &
legacy=$!
trap 'kill $legacy 2>/dev/null' EXIT
mono "$top/src/bin/Debug/Payables.exe"
