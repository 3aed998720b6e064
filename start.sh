#!/usr/bin/env bash
# Builds and starts the program on this machine, with the feed stand-in (stubs/) running and
# http_proxy pointed at it; the stand-in stops when the program ends.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build stubs/FeedStub.vbproj -nologo -v q
dotnet build src/WeatherWatcher.vbproj -nologo -v q
port=${FEED_PORT:-8731}
mono stubs/bin/Debug/net48/FeedStub.exe "$port" &
stub=$!
trap 'kill $stub' EXIT
sleep 1
cd src/bin/Debug/net48
http_proxy="http://127.0.0.1:$port" MONO_IOMAP=all mono WeatherWatcher.exe
