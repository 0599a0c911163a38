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
passed=0; failed=0; skipped=0; status=0
count() { sed -n "s/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p" "$out"; }
for t in $TESTS; do
  dll=$(dirname "$t")/bin/Debug/net48/$(basename "$t").dll
  # Mono's libgdiplus now and then crashes natively (in fontconfig while fonts are freed): then the
  # whole project runs again, up to twice. A test that fails fails the run.
  for try in 1 2 3; do
    rc=0
    # Into a file, not a pipe: a socat that a crashed test leaves running would hold a pipe open.
    # The run gets a session of its own, so that what it leaves running (socat) ends with it.
    # MONO_DEBUG=no-gdb-backtrace: after a native crash Mono prints its report and exits; its
    # debugger and telemetry dump could hang until the timeout.
    LD_PRELOAD=$PWD/stubs/ptyshim.so MONO_DEBUG=no-gdb-backtrace setsid xvfb-run -a timeout -k 10 600 mono "$runner" "$dll" -noshadow "$@" > "$out" 2>&1 &
    sid=$!
    wait $sid || rc=$?
    pkill -s $sid || true
    grep -v "^	\|^  at \|^Pkilling" "$out" | head -400
    tt=0; e=0; f=0; s=0
    read -r tt e f s < <(count) || true
    [ $rc = 0 ] && break
    grep -q "Native Crash Reporting" "$out" || break
    [ $try = 3 ] && break
    echo "running again after Mono's native crash: all of $t"
  done
  [ $rc = 0 ] || status=1
  passed=$((passed + tt - e - f - s)); skipped=$((skipped + s))
  # A run that fails with no failed test (a crash after the tests) counts as one failure.
  [ $rc = 0 ] || [ $((e + f)) -gt 0 ] || f=$((f + 1))
  failed=$((failed + e + f))
done
echo "$passed passed, $failed failed, $skipped skipped"
rm -f "$out"
exit $status
