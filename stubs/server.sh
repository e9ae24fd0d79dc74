#!/usr/bin/env bash
# Starts (or restarts) the download server's stand-in: nginx on 127.0.0.1:8765 serving out/server.
cd "$(dirname "$0")/.." && mkdir -p out/tmp out/server
nginx -p "$PWD/out/" -e nginx-error.log -c "$PWD/stubs/nginx.conf" -s stop 2>/dev/null && sleep 0.5
nginx -p "$PWD/out/" -e nginx-error.log -c "$PWD/stubs/nginx.conf"
