#!/bin/bash
# Builds torriZa and its tests, starts the program (run/start.sh), runs every test through it with
# xunit's console runner under mono, stops it, and ends with the counts: "N passed, N failed".
cd "$(dirname "$0")/.."
ROOT="$PWD"
bash run/start.sh || exit 1
dotnet build tests/torriZa.Tests.vbproj -nologo -v q || { bash run/stop.sh; exit 1; }
RUNNER="$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)"
MONO_IOMAP=all mono "$RUNNER" tests/bin/torriZa.Tests.dll -noshadow -parallel none -xml "$ROOT/.run/tests.xml" "$@"
STATUS=$?
bash run/stop.sh
python3 - "$ROOT/.run/tests.xml" <<'PY'
import sys, xml.etree.ElementTree as ET
try:
    a = ET.parse(sys.argv[1]).getroot().find('assembly')
    print(f"{a.get('passed')} passed, {int(a.get('failed')) + int(a.get('errors', 0))} failed" + (f", {a.get('skipped')} skipped" if a.get('skipped') != '0' else ''))
except Exception:
    print("0 passed, 1 failed")
PY
exit $STATUS
