#!/usr/bin/env bash
# Builds the whole suite and runs all tests under Mono. Without a DISPLAY it starts its own Xvfb
# with openbox: Mono raises Form.Activated only under a window manager, and FormsManager needs it.
set -uo pipefail
cd "$(dirname "$0")/.."
dotnet build IconCreatorSuite.slnx -nologo -v q || exit 1
export MONO_IOMAP=all
if [ -z "${DISPLAY:-}" ]; then
  export DISPLAY=:97
  Xvfb "$DISPLAY" -screen 0 1024x768x24 >/dev/null 2>&1 &
  trap 'kill %1 2>/dev/null' EXIT
  sleep 2
  openbox >/dev/null 2>&1 &
  sleep 1
fi
runner=$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3" -path '*net48*' -name xunit.console.exe | head -n 1)
log=$(mktemp)
# The runner gets a fresh home: Mono's file dialog opens in the folder kept there, else in ~/Desktop.
home=$(mktemp -d) && mkdir "$home/Desktop"
HOME="$home" timeout 1200 mono "$runner" tests/bin/Debug/net48/Tests.dll | tee "$log"
code=${PIPESTATUS[0]}
# The summary once more as "N passed, N failed".
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$log" |
  awk '{print $1-$2-$3-$4 " passed, " $2+$3 " failed"}'
rm -rf "$log" "$home"
exit "$code"
