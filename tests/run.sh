#!/bin/bash
# Builds the program and its tests, then runs the tests under Mono and Xvfb: each test class in a
# process of its own (the program keeps its state in module globals), or as the arguments say.
set -o pipefail
cd "$(dirname "$0")/.."
dotnet build tests/MozdehTests.vbproj -nologo -v q || exit 1
dotnet build stubs/HostPrograms -nologo -v q || exit 1
export PATH="$PWD/stubs/HostPrograms/bin:$PATH" MONO_IOMAP=all LANG=en_GB.UTF-8
RUNNER=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
run() {
  timeout 900 xvfb-run -a -s "-screen 0 1280x1024x24" \
    mono "$RUNNER" tests/bin/Debug/net48/MozdehTests.dll -parallel none -noshadow -noappdomain "$@"
}
if [ $# -gt 0 ]; then run "$@"; exit $?; fi
total=0; errors=0; failed=0; skipped=0; status=0
for class in $(sed -nE 's/^Public Class ([A-Za-z]+Tests)\b.*/\1/p' tests/*.vb); do
  log=$(mktemp)
  run -class "MozdehTests.$class" 2>&1 | tee "$log" || status=1
  line=$(grep -E "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+" "$log" | tail -1)
  if [ -z "$line" ]; then echo "$class: the run ended without a summary"; errors=$((errors + 1)); status=1; fi
  total=$((total + $(echo "$line" | sed -nE 's/.*Total: ([0-9]+).*/\1/p' | grep . || echo 0)))
  errors=$((errors + $(echo "$line" | sed -nE 's/.*Errors: ([0-9]+).*/\1/p' | grep . || echo 0)))
  failed=$((failed + $(echo "$line" | sed -nE 's/.*Failed: ([0-9]+).*/\1/p' | grep . || echo 0)))
  skipped=$((skipped + $(echo "$line" | sed -nE 's/.*Skipped: ([0-9]+).*/\1/p' | grep . || echo 0)))
  rm -f "$log"
done
echo "   All classes  Total: $total, Errors: $errors, Failed: $failed, Skipped: $skipped"
exit $status
