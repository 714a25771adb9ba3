#!/bin/sh
# Builds the stand-ins for the Windows DLLs into stubs/lib, where the start command's library path
# finds them.
set -e
cd "$(dirname "$0")"
mkdir -p lib
for name in dwmapi ole32; do
    gcc -shared -fPIC -O2 -o "lib/lib$name.so" "$name.c"
done
for name in user32 comctl32; do
    gcc -shared -fPIC -O2 -o "lib/lib$name.so" "$name.c" -l:libgdiplus.so.0
done
gcc -shared -fPIC -O2 -o lib/libshell32.so shell32.c -Llib -lcomctl32 -Wl,-rpath,'$ORIGIN'
