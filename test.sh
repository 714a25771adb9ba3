#!/bin/sh
# Builds the launcher, the stand-ins of stubs/ and the tests, then runs the tests on a virtual
# display, from the program folder.
set -e
root=$(cd "$(dirname "$0")" && pwd)
"$root/stubs/build.sh"
dotnet build "$root/tests/Launcher7.Tests.vbproj" -nologo -v q
. "$root/stubs/env.sh"
cd "$root"
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
# A new, empty home folder, as on a new machine: Mono's file dialogs keep their last folder there,
# and an earlier run's folder may be gone.
home=$(mktemp -d)
trap 'rm -rf "$home"' EXIT
HOME="$home" xvfb-run -a mono "$runner" tests/bin/Launcher7.Tests.dll -noshadow
