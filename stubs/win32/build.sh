#!/bin/sh
# Builds the Windows DLL stand-ins as lib<name>.so into the folder given: sh build.sh <output folder>
set -e
src=$(dirname "$0")
for name in kernel32 user32 shell32 hhctrl; do
    gcc -shared -fPIC -O2 -Wall -o "$1/lib$name.so" "$src/$name.c"
done
