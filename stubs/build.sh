#!/bin/sh
# Builds stubs/libwinapi.so, the stand-in for user32 and gdi32, and stubs/mono.config: Mono's own
# config with those DLLs mapped to it. Use it with MONO_CONFIG=stubs/mono.config (absolute path).
set -e
cd "$(dirname "$0")"
gcc -shared -fPIC -O2 -Wall -o libwinapi.so winapi.c -lX11 -l:libgdiplus.so.0 -lpthread
maps=""
for d in gdi32 gdi32.dll user32 user32.dll; do
    maps="$maps<dllmap dll=\"$d\" target=\"$PWD/libwinapi.so\" os=\"!windows\"/>"
done
grep -v 'dll="gdi32' /etc/mono/config | sed "s|</configuration>|$maps</configuration>|" > mono.config
