#!/usr/bin/env bash
# Builds both parts, the stand-ins in stubs/ and the tests, then runs every test under Mono on a
# virtual display.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build tests/Dramevio.Tests/Dramevio.Tests.vbproj -nologo -v q
export MONO_IOMAP=all
# The browser stand-in is found on PATH and records the pages it opens here.
export PATH="$PWD/stubs/Browser/bin/Debug/net48:$PATH" DRAMEVIO_BROWSER_DIR="$(mktemp -d)"
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" tests/Dramevio.Tests/bin/Debug/net48/Dramevio.Tests.dll -parallel none -noshadow "$@"
