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
# Under a window manager (openbox), as a user's desktop has one: it gives activation back after a
# message box closes, later than Windows does, and the ZalviTor tests must meet that.
xvfb-run -a sh -c 'ready=$(mktemp -u); openbox --startup "touch $ready" & until [ -e "$ready" ]; do sleep 0.1; done
  rm "$ready"; mono "$@"' sh "$runner" $asms -noappdomain -parallel none 2>&1 | tee "$out"
read total failed < <(sed -n '/TEST EXECUTION SUMMARY/,$p' "$out" | grep -E 'Total:' | grep -v 'GRAND' |
  awk -F'[:,]' '{t+=$2; e+=$4; f+=$6} END {print t+0, e+f+0}')
[ "$total" -gt 0 ] || failed=$((failed + 1))
echo "$(( total - ${failed:-0} )) passed, $failed failed"
[ "$failed" -eq 0 ]
