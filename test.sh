#!/usr/bin/env bash
# Builds everything (build.sh) and runs the tests under Xvfb, with the download server's stand-in.
set -euo pipefail
cd "$(dirname "$0")"
./build.sh
stubs/server.sh
trap 'nginx -p "$PWD/out/" -e nginx-error.log -c "$PWD/stubs/nginx.conf" -s stop' EXIT
export MONO_IOMAP=all MONO_REGISTRY_PATH="$PWD/out/registry"
xvfb-run -a dotnet test tests/Installer.Tests.vbproj
