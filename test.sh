#!/usr/bin/env bash
# Builds DockingSuite, DungeonArt, the stand-ins and the tests, then runs every test under Xvfb.
# The last line reads "N passed, N failed". Exits non-zero when the build or any test fails.
set -u
cd "$(dirname "$0")"
dotnet build DungeonArt.sln -nologo -v quiet || exit 1

# The runner is copied next to DungeonArt's tests, so that Application.StartupPath is the folder
# that holds the tiles and libuser32.so, as it is for DungeonArt.exe.
bin=DungeonArt/tests/bin/Debug/net48
export PATH="$PWD/stubs:$PATH" DUNGEONART_OPENED="$PWD/$bin/opened.txt"
xml="$bin/results.xml"
rm -f "$xml"
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$bin/xunit.console.exe" \
  DockingSuite/tests/bin/Debug/net48/DockingSuite.Tests.dll "$bin/DungeonArt.Tests.dll" \
  -parallel none -noappdomain -xml "$xml"
status=$?
sum() { grep -o "<assembly [^>]*" "$xml" 2>/dev/null | grep -o " $1=\"[0-9]*\"" | grep -o "[0-9]*" | awk '{s += $1} END {print s + 0}'; }
echo "$(sum passed) passed, $(sum failed) failed"
[ -f "$xml" ] || status=1
exit $status
