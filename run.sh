#!/usr/bin/env bash
# Starts SK5033 as a user does: PostgreSQL and the database first, then the program under Mono
# (inside xvfb-run when there is no display).
set -euo pipefail
cd "$(dirname "$0")"
src/db/setup.sh
dotnet build src/SK5033.vbproj -nologo -v q
export MONO_IOMAP=all
cd src/bin/Debug/net48
if [ -n "${DISPLAY:-}" ]; then
  exec mono SK5033.exe "$@"
fi
exec xvfb-run -a -s "-screen 0 1280x1024x24" mono SK5033.exe "$@"
