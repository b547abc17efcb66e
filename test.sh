#!/usr/bin/env bash
# Builds the program and its tests, then runs the tests under Xvfb with a fresh registry (HOME).
set -e
cd "$(dirname "$0")/002_cSurveyPC"
dotnet build tests/Tests.vbproj
export MONO_IOMAP=all
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
results="$(mktemp)"
status=0
run() { HOME="$(mktemp -d)" timeout 900 xvfb-run -a mono "$runner" tests/bin/Debug/net48/Tests.dll -xml "$results"; }
# Mono under Xvfb has been seen to hang now and then: a run that times out is run once more.
run || status=$?
if [ $status -eq 124 ]; then echo "the test run hung; running it once more"; status=0; run || status=$?; fi
python3 - "$results" <<'PY'
import sys, xml.etree.ElementTree as ET
a = ET.parse(sys.argv[1]).getroot().find("assembly")
t, f, e = int(a.get("total")), int(a.get("failed")), int(a.get("errors"))
print(f"{t - f - e - int(a.get('skipped'))} passed, {f + e} failed")
PY
exit $status
