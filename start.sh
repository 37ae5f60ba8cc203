#!/usr/bin/env bash
# Builds and starts Dramevio under Mono with the stand-ins it needs from stubs/: SQL Server on
# 127.0.0.1:1433 (server name "localhost"), SMTP on 127.0.0.1:25 (mail in stubs/Smtp/mail) and
# the browser (pages it opened in stubs/Browser/opened). Runs on $DISPLAY or, without one, on a
# virtual display.
set -euo pipefail
cd "$(dirname "$0")"
for p in 001_Dramevio/src/Dramevio.vbproj stubs/SqlServer/SqlServerStandIn.vbproj stubs/Smtp/Smtp.vbproj stubs/Browser/Browser.vbproj; do
    dotnet build "$p" -nologo -v q
done
pids=()
trap 'kill "${pids[@]}" 2>/dev/null || true' EXIT
mono stubs/SqlServer/bin/Debug/net48/SqlServerStandIn.exe --port 1433 & pids+=($!)
mono stubs/Smtp/bin/Debug/net48/SmtpStandIn.exe --port 25 --dir "$PWD/stubs/Smtp/mail" & pids+=($!)
export PATH="$PWD/stubs/Browser/bin/Debug/net48:$PATH" DRAMEVIO_BROWSER_DIR="$PWD/stubs/Browser/opened"
export MONO_IOMAP=all
app=001_Dramevio/src/bin/Debug/net48/Dramevio.exe
if [ -n "${DISPLAY:-}" ]; then
    mono "$app"
else
    xvfb-run -a -s "-screen 0 1280x1024x24" mono "$app"
fi
