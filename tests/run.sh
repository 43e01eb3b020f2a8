#!/bin/bash
# Builds the program and its tests, then runs the tests under Mono and Xvfb: each test class in a
# process of its own (the program keeps its state in module globals), or as the arguments say.
set -o pipefail
cd "$(dirname "$0")/.."
dotnet build tests/MozdehTests.vbproj -nologo -v q || exit 1
dotnet build stubs/HostPrograms -nologo -v q || exit 1
export PATH="$PWD/stubs/HostPrograms/bin:$PATH" MONO_IOMAP=all LANG=en_GB.UTF-8
RUNNER=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
# One X server for the whole run: a server started per class can race the last one's shutdown.
dfile=$(mktemp)
Xvfb -displayfd 1 -screen 0 1280x1024x24 -nolisten tcp >"$dfile" 2>/dev/null &
xpid=$!
trap 'kill $xpid 2>/dev/null; rm -f "$dfile"' EXIT
for i in $(seq 100); do [ -s "$dfile" ] && break; sleep 0.1; done
export DISPLAY=":$(head -1 "$dfile")"
run() {
  timeout 900 mono "$RUNNER" tests/bin/Debug/net48/MozdehTests.dll -parallel none -noshadow -noappdomain "$@"
}
if [ $# -gt 0 ]; then run "$@"; exit $?; fi
total=0; errors=0; failed=0; skipped=0; status=0
run_class() {
  sleep 3  # lets the X server finish with the last process's windows
  log=$(mktemp)
  run -class "MozdehTests.$1" >"$log" 2>&1 &
  pid=$!
  tail -n +1 -f --pid=$pid "$log" &
  tailpid=$!
  # The program's windows can keep the process busy after its summary: it then has 30 s to end.
  while kill -0 $pid 2>/dev/null && ! grep -q "Total: [0-9]*, Errors" "$log"; do sleep 1; done
  for i in $(seq 30); do kill -0 $pid 2>/dev/null || break; sleep 1; done
  kill -0 $pid 2>/dev/null && { echo "$1: stopped 30 s after its summary"; pkill -KILL -P $pid; }
  wait $pid; rc=$?
  wait $tailpid
  line=$(grep -E "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+" "$log" | tail -1)
  rm -f "$log"
}
for class in $(sed -nE 's/^Public Class ([A-Za-z]+Tests)\b.*/\1/p' tests/*.vb); do
  run_class $class
  # Mono's X11 layer now and then fails to open the display or crashes in native code: once more.
  [ -z "$line" ] && { echo "$class: the run ended (exit $rc) without a summary; running it again"; run_class $class; }
  if [ -z "$line" ]; then echo "$class: the run ended (exit $rc) without a summary"; errors=$((errors + 1)); status=1; fi
  total=$((total + $(echo "$line" | sed -nE 's/.*Total: ([0-9]+).*/\1/p' | grep . || echo 0)))
  errors=$((errors + $(echo "$line" | sed -nE 's/.*Errors: ([0-9]+).*/\1/p' | grep . || echo 0)))
  failed=$((failed + $(echo "$line" | sed -nE 's/.*Failed: ([0-9]+).*/\1/p' | grep . || echo 0)))
  skipped=$((skipped + $(echo "$line" | sed -nE 's/.*Skipped: ([0-9]+).*/\1/p' | grep . || echo 0)))
done
[ $((errors + failed)) -gt 0 ] && status=1
echo "   All classes  Total: $total, Errors: $errors, Failed: $failed, Skipped: $skipped"
exit $status
