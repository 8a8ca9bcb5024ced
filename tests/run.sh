#!/usr/bin/env bash
# Builds TELREREN and runs its tests under Mono: starts the SQL Server stand-in (fresh sample
# data) and, when there is no display, an Xvfb one.
set -euo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
bash "$root/stubs/SqlServer/start.sh"
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :99 -screen 0 1280x800x24 >/dev/null 2>&1 &
  export DISPLAY=:99
  sleep 2
fi
export MONO_IOMAP=all
dotnet test "$root/tests/TELREREN.Tests.vbproj" --nologo "$@"
