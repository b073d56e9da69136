#!/usr/bin/env bash
# Builds the three parts, their stand-ins and the example, then runs all the tests under Mono.
# Windows Forms needs a display: DISPLAY must name one (Xvfb).
set -euo pipefail
cd "$(dirname "$0")"
for project in 001_Sample2/tests 003_Sample3/tests 002_elrilia/tests 002_elrilia/example; do
  dotnet build "$project" -v q -nologo
done
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
mono "$packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" \
  001_Sample2/tests/bin/Debug/net48/Sample2.Tests.dll \
  003_Sample3/tests/bin/Debug/net48/Sample3.Tests.dll \
  002_elrilia/tests/bin/Debug/net48/elrilia.Tests.dll -parallel none
