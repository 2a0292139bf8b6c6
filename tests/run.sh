#!/usr/bin/env bash
# Builds the program and its tests, then runs the tests under Mono with a virtual display.
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build tests/ChainLP.Tests -v q -nologo
timeout 1800 xvfb-run -a mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe \
  tests/ChainLP.Tests/bin/Debug/net48/ChainLP.Tests.dll -parallel none -noshadow -noappdomain
