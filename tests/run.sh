#!/usr/bin/env bash
# Builds the program, the feed stand-in and the tests, starts the stand-in, runs the tests under
# mono (in Xvfb when there is no display, with the registry in a temporary HOME) and prints
# "N passed, N failed". Exits non-zero when a test fails.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build stubs/FeedStub.vbproj -nologo -v q
dotnet build tests/WeatherWatcher.Tests.vbproj -nologo -v q
runner=$(ls "$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')"xunit.runner.console/2.9.3/tools/net48*/xunit.console.exe | head -n 1)
port=${FEED_PORT:-8732}
mono stubs/bin/Debug/net48/FeedStub.exe "$port" &
stub=$!
home=$(mktemp -d)
trap 'kill $stub; rm -rf "$home"' EXIT
sleep 1
results="$home/results.xml"
status=0
HOME="$home" http_proxy="http://127.0.0.1:$port" MONO_IOMAP=all \
  xvfb-run -a -s "-screen 0 1024x768x24" mono "$runner" tests/bin/Debug/net48/WeatherWatcher.Tests.dll -noshadow -parallel none -xml "$results" "$@" || status=$?
python3 - "$results" <<'PY'
import sys, xml.etree.ElementTree as ET
a = ET.parse(sys.argv[1]).getroot().find('assembly')
print('%s passed, %s failed, %s skipped' % (a.get('passed'), int(a.get('failed')) + int(a.get('errors', 0)), a.get('skipped')))
PY
exit $status
