#!/usr/bin/env bash
# Starts cydeTo against the stand-ins: the stand-in web server on 127.0.0.1, the stand-in program
# under the names cydeTo starts (on PATH and beside cydeTo.exe), and cydeTo's own settings
# "proxy" and "ServerIP" (HKLM\Software\cydeTo) pointing at this machine. Build first with test.sh.
set -euo pipefail
ROOT=$(cd "$(dirname "$0")/.." && pwd)
PORT=${PORT:-8099}
APP=$ROOT/cydeTo/src/bin/Debug/net48
FAKE=$ROOT/stubs/fakeapp/bin/Debug/net48/FakeApp.exe
BIN=$APP/standin-bin
mkdir -p "$BIN" "$APP/Apps"
for name in RemoteWellavio.exe intvlp.exe intvlp_x64.exe dwins.exe Setup7.exe msiexec.exe start xdg-open; do
  printf '#!/bin/sh\nFAKEAPP_NAME=%s exec mono "%s" "$@"\n' "$name" "$FAKE" > "$BIN/$name"
  chmod +x "$BIN/$name"
done
cp "$BIN/RemoteWellavio.exe" "$APP/Apps/"
cp "$BIN/intvlp.exe" "$BIN/intvlp_x64.exe" "$BIN/dwins.exe" "$APP/"
# libgdiplus opens App_Path() & "\imglogo-PureNet.bmp" literally (MONO_IOMAP maps managed access only).
ln -sf "$APP/imglogo-PureNet.bmp" "$APP\imglogo-PureNet.bmp"
export PATH=$BIN:$PATH MONO_IOMAP=all
mono "$ROOT/stubs/server/bin/Debug/net48/StandInServer.exe" "$PORT" > "${TMPDIR:-/tmp}/standin-server.log" 2>&1 &
SERVER=$!
trap 'kill $SERVER 2>/dev/null || true' EXIT
csharp -e "Microsoft.Win32.Registry.SetValue(@\"HKEY_LOCAL_MACHINE\\Software\\cydeTo\", \"proxy\", \"127.0.0.1:$PORT\"); Microsoft.Win32.Registry.SetValue(@\"HKEY_LOCAL_MACHINE\\Software\\cydeTo\", \"ServerIP\", \"127.0.0.1\");" > /dev/null
cd "$APP"
mono cydeTo.exe "$@"
