#!/bin/sh
# Starts the launcher: with no argument the setup form, with a page name that page's popup.
root=$(cd "$(dirname "$0")" && pwd)
. "$root/stubs/env.sh"
cd "$root/bin"
if [ -z "$DISPLAY" ]; then
    exec xvfb-run -a mono 7Launcher.exe "$@"
fi
exec mono 7Launcher.exe "$@"
