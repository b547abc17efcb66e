#!/usr/bin/env bash
# Builds the program and its tests, then runs the tests under Xvfb with a fresh registry (HOME).
set -e
cd "$(dirname "$0")/cSurveyPC"
dotnet build tests/Tests.vbproj
export MONO_IOMAP=all
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
results="$(mktemp)"
status=0
run() { HOME="$(mktemp -d)" timeout 300 xvfb-run -a mono "$runner" tests/bin/Debug/net48/Tests.dll -xml "$results"; }
# Now and then Mono crashes while freeing fonts at exit (libgdiplus), before the results are written,
# and its crash reporter may hang: such a run is run again, at most three times in all.
for attempt in 1 2 3; do
    status=0
    : > "$results"
    run || status=$?
    [ -s "$results" ] && break
    echo "the test run ended without results (attempt $attempt, exit $status)"
done
python3 - "$results" <<'PY'
import sys, xml.etree.ElementTree as ET
a = ET.parse(sys.argv[1]).getroot().find("assembly")
t, f, e = int(a.get("total")), int(a.get("failed")), int(a.get("errors"))
print(f"{t - f - e - int(a.get('skipped'))} passed, {f + e} failed")
PY
exit $status
