#!/bin/bash
# Builds the program and its tests, then runs the tests under Mono with Xvfb.
set -e
cd "$(dirname "$0")"
bash stubs/build.sh
dotnet build tests/SolmeFen.Tests/SolmeFen.Tests.vbproj
cd tests/SolmeFen.Tests/bin/Debug/net48
MONO_IOMAP=all xvfb-run -a mono ~/.nuget/packages/nunit.consolerunner/3.16.3/tools/nunit3-console.exe SolmeFen.Tests.dll --noresult
