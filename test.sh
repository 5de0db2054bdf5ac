#!/bin/bash
# Builds everything and runs every test assembly; the last line reads "N passed, N failed".
cd "$(dirname "$0")"
./build.sh || { echo "0 passed, 1 failed"; exit 1; }
export MONO_IOMAP=all
runner=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48)/xunit.console.exe
asms=""
for a in 001_ObroVikIE/ObroVik.IE.Tests/bin/Debug/net48/ObroVik.IE.Tests.dll \
         002_EasyTHIX/EasyTHIX.Tests/bin/Debug/net48/EasyTHIX.Tests.dll \
         003_zalvitor/zalvitor.Tests/bin/Debug/net48/zalvitor.Tests.dll; do
  [ -f "$a" ] && asms="$asms $a"
done
out=$(mktemp)
xvfb-run -a mono "$runner" $asms -noappdomain -parallel none 2>&1 | tee "$out"
total=$(grep -oE 'Total: *[0-9]+' "$out" | tail -1 | grep -oE '[0-9]+')
failed=$(grep -oE 'Failed: *[0-9]+' "$out" | tail -1 | grep -oE '[0-9]+')
errors=$(grep -oE 'Errors: *[0-9]+' "$out" | tail -1 | grep -oE '[0-9]+')
total=${total:-0}; failed=$(( ${failed:-0} + ${errors:-0} ))
[ "$total" -gt 0 ] || failed=$((failed + 1))
echo "$(( total - ${failed:-0} )) passed, $failed failed"
[ "$failed" -eq 0 ]
