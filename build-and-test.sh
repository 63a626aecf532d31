#!/usr/bin/env bash
# Builds the three programs, the stand-ins and the tests into bin/, then runs the tests
# under Mono inside Xvfb with the openbox window manager.
set -euo pipefail
cd "$(dirname "$0")"
for project in stubs/labserver/labserver.vbproj 001_updatelablinkgate/src/updatelablinkgate.vbproj \
    002_WindowsApp1/src/WindowsApp1.vbproj 003_pcc/src/pcc.vbproj tests/LabTests/LabTests.vbproj; do
    dotnet build "$project" -nologo -v quiet -clp:ErrorsOnly
done
export MONO_IOMAP=all
runner="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
mkdir -p bin/run
cd bin/run
status=0
xvfb-run -a -s "-screen 0 1920x1080x24" sh -c "openbox & sleep 1; mono '$runner' ../tests/LabTests.dll -parallel none -noappdomain -xml results.xml" || status=$?
python3 - <<'PY'
import xml.etree.ElementTree as et
a = et.parse('results.xml').getroot().find('assembly')
print(f"{a.get('passed')} passed, {a.get('failed')} failed, {a.get('skipped')} skipped")
PY
exit $status
