#!/bin/bash
# Builds RemoteConnect and its tests and runs them under Mono and Xvfb with the stand-ins of stubs/.
# The main window reads "hdd" from the command line: the test assembly runs under that name, and the
# tests of the start off a USB stick (trait Start=usb) run again under their own name.
set -e
ROOT=$(cd "$(dirname "$0")" && pwd)
dotnet build "$ROOT/tests/RemoteConnect.Tests/RemoteConnect.Tests.vbproj" -v q -nologo
. "$ROOT/stubs/env.sh"
cd "$ROOT/tests/RemoteConnect.Tests/bin/Debug/net48"
ln -sf RemoteConnect.Tests.dll hdd
XUNIT="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
set +e
xvfb-run -a mono "$XUNIT" hdd -noshadow -noappdomain -parallel none -notrait Start=usb | tee /tmp/rc-tests.log
rc1=${PIPESTATUS[0]}
xvfb-run -a mono "$XUNIT" RemoteConnect.Tests.dll -noshadow -noappdomain -parallel none -trait Start=usb | tee -a /tmp/rc-tests.log
rc2=${PIPESTATUS[0]}
grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' /tmp/rc-tests.log |
  awk -F'[:,] *' '{t+=$2; e+=$4; f+=$6; s+=$8} END {print "tests: " t-e-f-s " passed, " e+f " failed"}'
[ "$rc1" = 0 ] && [ "$rc2" = 0 ]
