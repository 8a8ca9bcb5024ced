#!/usr/bin/env bash
# Starts the SQL Server stand-in with the sample data, builds the start and opens the Sales
# Returns form as the menu program would (needs a display: DISPLAY, e.g. Xvfb's).
set -euo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
bash "$root/stubs/SqlServer/start.sh"
dotnet build "$root/start/start.vbproj" -nologo -v q -o "$root/start/bin/out"
MONO_IOMAP=all exec mono "$root/start/bin/out/start.exe"
