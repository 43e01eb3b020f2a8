#!/bin/bash
# Builds the program and its tests, then runs the tests under Mono and Xvfb.
set -o pipefail
cd "$(dirname "$0")/.."
dotnet build tests/MozdehTests.vbproj -nologo -v q || exit 1
dotnet build stubs/HostPrograms -nologo -v q || exit 1
export PATH="$PWD/stubs/HostPrograms/bin:$PATH"
RUNNER=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
MONO_IOMAP=all LANG=en_GB.UTF-8 xvfb-run -a -s "-screen 0 1280x1024x24" \
  mono "$RUNNER" tests/bin/Debug/net48/MozdehTests.dll -parallel none -noshadow "$@"
