#!/usr/bin/env bash
# Builds the stand-ins for the Windows host into run/, the folder the launcher runs in: the shell
# (Explorer.exe) and kernel32 (libkernel32.so) beside it, and the C: drive, with the game in a
# folder of its own and a Windows folder.
set -e
cd "$(dirname "$0")"
mkdir -p ../run/C:/Games ../run/C:/Windows
gcc -O2 -o ../run/Explorer.exe program.c
cp ../run/Explorer.exe ../run/C:/Games/age2_x1.exe
gcc -O2 -shared -fPIC $(pkg-config --cflags mono-2) -o ../run/libkernel32.so kernel32.c
