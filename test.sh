#!/bin/bash
# Builds every project in the build and runs all tests under Mono and Xvfb.
set -e -o pipefail
cd "$(dirname "$0")"
TESTS="002_TorvaRia/tests/TorvaRia.Tests 001_IxlaTra/tests/IxlaTra.Tests"
runner=$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
# Mono's SerialPort opens the tests' virtual ports (ptys) only with the ioctl shim of stubs/.
[ -f stubs/ptyshim.so ] || gcc -shared -fPIC -O2 -o stubs/ptyshim.so stubs/ptyshim.c -ldl
for t in $TESTS; do dotnet build -nologo -v q "$t.vbproj"; done
out=$(mktemp)
status=0
for t in $TESTS; do
  dll=$(dirname "$t")/bin/Debug/net48/$(basename "$t").dll
  LD_PRELOAD=$PWD/stubs/ptyshim.so xvfb-run -a mono "$runner" "$dll" -noshadow "$@" | tee -a "$out" || status=1
done
awk -F'[:,] *' '/Total:/ { for (i = 1; i < NF; i++) { if ($i ~ /Total$/) t += $(i+1); if ($i ~ /Failed$/ || $i ~ /Errors$/) f += $(i+1); if ($i ~ /Skipped$/) s += $(i+1) } }
  END { printf "%d passed, %d failed, %d skipped\n", t - f - s, f, s }' "$out"
rm -f "$out"
exit $status
