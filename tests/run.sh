#!/bin/sh
# Builds Maker, its stand-ins and the tests, then runs the tests under Mono on a display.
set -e
cd "$(dirname "$0")/.."
dotnet build tests/Maker.Tests.vbproj -nologo -v q
export MONO_IOMAP=all
runner="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
if [ -z "$DISPLAY" ]; then
    exec xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" tests/bin/Debug/Maker.Tests.dll -noshadow -parallel none "$@"
fi
exec mono "$runner" tests/bin/Debug/Maker.Tests.dll -noshadow -parallel none "$@"
