#!/bin/sh
# Builds the stand-ins for the Windows DLLs into stubs/lib, where the start command's library path
# finds them.
set -e
cd "$(dirname "$0")"
mkdir -p lib
for name in dwmapi user32 ole32; do
    gcc -shared -fPIC -O2 -o "lib/lib$name.so" "$name.c"
done
gcc -shared -fPIC -O2 -o lib/libcomctl32.so comctl32.c -l:libgdiplus.so.0
gcc -shared -fPIC -O2 -o lib/libshell32.so shell32.c -Llib -lcomctl32 -Wl,-rpath,'$ORIGIN'
