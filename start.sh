#!/bin/bash
# Builds the program and the stand-in for the URL services, starts the stand-in on a loopback
# port, runs the program through it and ends the stand-in when the program closes.
# Usage: ./start.sh [VERSION]   (the version the stand-in announces, 2.0 by default)
set -e
cd "$(dirname "$0")"
dotnet build stubs -nologo -v q
dotnet build src -nologo -v q
PORT=${PORT:-8089}
mono stubs/bin/Debug/net48/UrlServices.exe "$PORT" "${1:-2.0}" &
STUB=$!
trap 'kill $STUB' EXIT
sleep 1
http_proxy=http://127.0.0.1:$PORT mono src/bin/Debug/net48/part.exe
