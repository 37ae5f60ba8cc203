#!/usr/bin/env bash
# Builds and starts Dramevio under Mono, with the stand-ins it needs from stubs/, on the display
# in $DISPLAY or, where there is none, on a virtual one.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build 001_Dramevio/src/Dramevio.vbproj -nologo -v q
export MONO_IOMAP=all
app=001_Dramevio/src/bin/Debug/net48/Dramevio.exe
if [ -n "${DISPLAY:-}" ]; then
    mono "$app"
else
    xvfb-run -a -s "-screen 0 1280x1024x24" mono "$app"
fi
