#!/bin/bash
# Start command: starts PostgreSQL and CUPS, builds SK3004 and runs it under Mono (under Xvfb when
# there is no display). The arguments are the program's command line, e.g. ./run.sh 3
set -e
cd "$(dirname "$0")"
tools/services.sh
dotnet build src/SK3004.vbproj -nologo -v q >/dev/null
export MONO_IOMAP=all
exe=src/bin/Debug/net48/SK3004.exe
if [ -n "$DISPLAY" ]; then exec mono "$exe" "$@"; else exec xvfb-run -a mono "$exe" "$@"; fi
