#!/bin/bash
# Test command: starts PostgreSQL and CUPS, builds everything and runs all tests with the xunit
# console runner under Mono (with no display: under Xvfb with openbox as the window manager, as on a
# user's desktop).
set -e
cd "$(dirname "$0")"
tools/services.sh
dotnet build SK3004.slnx -nologo -v q
out=tests/SK3004.Tests/bin/Debug/net48
nuget=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
cp -r "$nuget/xunit.runner.console/2.9.3/tools/net48/." "$out/"
export MONO_IOMAP=all
run=(mono "$out/xunit.console.exe" "$out/SK3004.Tests.dll" -noappdomain -parallel none -xml "$out/results.xml")
wm='openbox >/dev/null 2>&1 & until xdotool get_desktop >/dev/null 2>&1; do sleep 0.2; done; exec "$@"'
[ -n "$DISPLAY" ] || run=(xvfb-run -a bash -c "$wm" _ "${run[@]}")
rm -f "$out/results.xml"
rc=0; "${run[@]}" || rc=$?
python3 -c "import sys,xml.etree.ElementTree as E; a=E.parse(sys.argv[1]).getroot().find('assembly'); print(f\"{a.get('passed')} passed, {a.get('failed')} failed, {a.get('skipped')} skipped\")" "$out/results.xml"
exit $rc
