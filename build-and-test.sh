#!/usr/bin/env bash
# Builds the whole solution and runs every test assembly under Mono (xunit console runner, Xvfb).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build SBAS.sln -c Release -nologo -v q
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
export MONO_IOMAP=all
mkdir -p TestResults
status=0
for dll in tests/*/bin/Release/net48/*.Tests.dll; do
  xvfb-run -a mono "$runner" "$dll" -noshadow -parallel none -xml "TestResults/$(basename "$dll" .dll).xml" || status=1
done
python3 - <<'PY'
import glob, xml.etree.ElementTree as ET
p = f = 0
for x in glob.glob("TestResults/*.xml"):
    for a in ET.parse(x).getroot().iter("assembly"):
        p += int(a.get("passed", 0)); f += int(a.get("failed", 0)) + int(a.get("errors", 0))
print(f"{p} passed, {f} failed")
PY
exit $status
