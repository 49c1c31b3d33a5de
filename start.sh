#!/usr/bin/env bash
# Starts the document-server stand-in (stubs/DocumentServer) on 127.0.0.1 and the program on DISPLAY (under Xvfb when none is set).
# Build first with ./build-and-test.sh. PORT and DATA choose the server's port and data folder.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
mono stubs/DocumentServer/bin/Release/DocumentServer.exe "${PORT:-8085}" "${DATA:-$HOME/.dfm-server-data}" &
trap 'kill $!' EXIT
if [ -n "${DISPLAY:-}" ]; then
  mono GarraRio/bin/Release/GarraRio.exe "$@"
else
  xvfb-run -a -s "-screen 0 1280x1024x24" mono GarraRio/bin/Release/GarraRio.exe "$@"
fi
