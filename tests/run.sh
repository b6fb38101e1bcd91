#!/usr/bin/env bash
# Builds every part and runs the Visual Basic tests under Mono and Xvfb.
set -eo pipefail
cd "$(dirname "$0")/.."
bash stubs/SqlServerStandIn/start.sh
dotnet build stubs/HostExample/HostExample.vbproj -nologo -v q
dotnet build tests/FSInsert2Mitaria.Tests/FSInsert2Mitaria.Tests.vbproj -nologo -v q
export MONO_IOMAP=all
timeout 900 xvfb-run -a mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe \
  tests/FSInsert2Mitaria.Tests/bin/Debug/net48/FSInsert2Mitaria.Tests.dll -noappdomain -parallel none | tee /tmp/xunit.out || rc=$?
# the summary as "N passed, N failed"
sed -nE 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \2 \3 \4/p' /tmp/xunit.out |
  awk '{printf "%d passed, %d failed\n", $1-$2-$3-$4, $2+$3}'
exit ${rc:-0}
