#!/bin/sh
# Builds the launcher, the stand-ins of stubs/ and the tests, then runs the tests on a virtual
# display, from the program folder.
set -e
root=$(cd "$(dirname "$0")" && pwd)
"$root/stubs/build.sh"
dotnet build "$root/tests/Launcher7.Tests.vbproj" -nologo -v q
. "$root/stubs/env.sh"
cd "$root"
xvfb-run -a mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    tests/bin/Launcher7.Tests.dll -noshadow
