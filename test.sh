#!/usr/bin/env bash
# Builds every part and runs all tests under Mono, with the stand-in server started for them.
set -euo pipefail
cd "$(dirname "$0")"
PORT=${PORT:-8099}
export MONO_IOMAP=all
for p in DataForm/src DataForm/example DataForm/tests stubs/server stubs/fakeapp cydeTo/src cydeTo/tests; do
  dotnet build "$p" -v q -nologo
done
gcc -shared -fPIC -o cydeTo/src/bin/Debug/net48/libkernel32.so stubs/kernel32.c
cp cydeTo/src/bin/Debug/net48/libkernel32.so cydeTo/tests/bin/Debug/net48/
TESTAPP=$PWD/cydeTo/tests/bin/Debug/net48
# libgdiplus opens App_Path() & "\imglogo-PureNet.bmp" literally (MONO_IOMAP maps managed access only).
ln -sf "$TESTAPP/imglogo-PureNet.bmp" "$TESTAPP\imglogo-PureNet.bmp"
# Remote assistance starts Apps\RemoteWellavio.exe: the stand-in program under that name.
mkdir -p "$TESTAPP/Apps" && cp stubs/fakeapp/bin/Debug/net48/FakeApp.exe "$TESTAPP/Apps/RemoteWellavio.exe"
mkdir -p /usr/share/eWellavio
mono stubs/server/bin/Debug/net48/StandInServer.exe "$PORT" > /tmp/standin-server.log 2>&1 &
SERVER=$!
# The cydeTo tests write settings and journals: they run on a copy of the registry and in a
# temp folder of their own, and both are put back afterwards.
SCRATCH=$(mktemp -d)
mkdir -p /etc/mono/registry ~/.mono/registry
cp -a /etc/mono/registry "$SCRATCH/machine"; cp -a ~/.mono/registry "$SCRATCH/user"
restore() {
  kill $SERVER 2>/dev/null || true
  rm -rf /etc/mono/registry ~/.mono/registry
  cp -a "$SCRATCH/machine" /etc/mono/registry; cp -a "$SCRATCH/user" ~/.mono/registry
  rm -rf "$SCRATCH"
}
trap restore EXIT
sleep 1
RUNNER=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe
http_proxy=http://127.0.0.1:$PORT mono "$RUNNER" DataForm/tests/bin/Debug/net48/DataForm.Tests.dll
mkdir -p "$SCRATCH/tmp"
PORT=$PORT TMPDIR=$SCRATCH/tmp timeout 900 xvfb-run -a mono "$RUNNER" cydeTo/tests/bin/Debug/net48/cydeTo.Tests.dll -noshadow
