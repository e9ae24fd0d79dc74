#!/usr/bin/env bash
# Builds the installer with the stand-ins in stubs/ into out/: out/app (the program with
# linetD2_x64.dll beside it) and out/server (the packages that the download server's stand-in serves).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build src/Installer.vbproj -o out/app
gcc -shared -fPIC -O2 -Wall -o out/app/linetD2_x64.dll stubs/linetD2_x64.c
dotnet build stubs/setup/Setup.vbproj -o out/setup
mkdir -p out/server
cp out/setup/Setup.exe out/server/App_4.2.0.exe
cp out/setup/Setup.exe out/server/Beta_4.1.5.exe
cp stubs/Sample.library out/server/
