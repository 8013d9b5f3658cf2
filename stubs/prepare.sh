#!/bin/sh
# Prepares the host stand-ins that iconChanger needs under Mono on Linux (see README.md):
# - builds stubs/libuser32.so, the stand-in for user32.dll (stubs/user32.c);
# - creates the Run key, the stand-in for HKCU\SOFTWARE\Microsoft\Windows\CurrentVersion\Run,
#   which Windows always has and Mono's registry (folders under ~/.mono/registry) starts without.
set -e
here=$(cd "$(dirname "$0")" && pwd)
gcc -shared -fPIC -o "$here/libuser32.so" "$here/user32.c" -lX11
mkdir -p "$HOME/.mono/registry/CurrentUser/software/microsoft/windows/currentversion/run"
