#!/usr/bin/env bash
# Starts the installer as its users do, on the stand-ins: the download server on 127.0.0.1:8765 and
# the package list that linetD2_x64.dll hands out. One argument, an installed program's exe, starts
# an update of it. Without a display the window opens under Xvfb.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
"$here/stubs/server.sh"
export LINETD2_PACKAGE_LIST="${LINETD2_PACKAGE_LIST:-$here/stubs/packages.txt}" MONO_IOMAP=all
if [ -z "${DISPLAY:-}" ]; then exec xvfb-run -a mono "$here/out/app/Installer.exe" "$@"; fi
exec mono "$here/out/app/Installer.exe" "$@"
