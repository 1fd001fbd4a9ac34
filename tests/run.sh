#!/usr/bin/env bash
# Builds the stand-ins and the tests, and runs the tests under Mono with a HOME of their own and
# kernel32's stand-in on the library path. The game that the Play test starts is ended after the run.
set -e
cd "$(dirname "$0")/.."
bash stubs/build.sh
dotnet build tests/Tests.vbproj
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
status=0
HOME=$(mktemp -d) MONO_IOMAP=all LD_LIBRARY_PATH=$PWD/run xvfb-run -a mono "$runner" tests/bin/Debug/net48/Tests.dll || status=$?
pkill -x age2_x1.exe || true
exit $status
