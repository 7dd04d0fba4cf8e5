#!/bin/bash
# Builds every part, then runs each test project under Mono from its output folder, which holds
# the data files; a message box waits for ever, hence Xvfb and a timeout.
set -o pipefail
cd "$(dirname "$0")"
dotnet build KhmerSorting.slnx || exit 1
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
log=$(mktemp)
status=0
for dll in */*Tests/bin/Debug/net48/*Tests.dll; do
  (cd "$(dirname "$dll")" && MONO_IOMAP=all timeout 600 xvfb-run -a mono "$runner" "$(basename "$dll")") 2>&1 | tee -a "$log" || status=1
done
awk -F'[:,] *' '/Total:/ { t += $2; f += $4 + $6; s += $8 } END { printf "%d passed, %d failed, %d skipped\n", t - f - s, f, s }' "$log"
exit $status
