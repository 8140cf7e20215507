#!/usr/bin/env bash
# Installs what is missing (Mono, Xvfb), builds the solution and runs every test assembly under
# Mono inside xvfb-run. Ends with the line "N passed, N failed"; fails when a test fails or none ran.
set -euo pipefail
cd "$(dirname "$0")/.."
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! command -v xauth >/dev/null ||
   ! ldconfig -p | grep -q libXtst.so.6; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete xvfb xauth libxtst6
fi
export MONO_IOMAP=all DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1
dotnet build eaForms.slnx -c Release -nologo -v q
runner="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
mapfile -t dlls < <(ls tests/*/bin/Release/net48/*.Tests.dll)
rm -rf tests/out; mkdir -p tests/out
status=0
# One process for each test assembly: the parts keep shared state (EFCP, settings) in statics.
for dll in "${dlls[@]}"; do
  timeout 900 xvfb-run -a mono "$runner" "$dll" -noappdomain -parallel none -xml "tests/out/$(basename "$dll" .dll).xml" || status=$?
done
python3 - tests/out/*.xml <<'PY'
import sys, xml.etree.ElementTree as ET
r = []
for f in sys.argv[1:]:
    try:
        r += ET.parse(f).getroot().findall('assembly')
    except Exception:
        pass
p = sum(int(a.get('passed', 0)) for a in r)
f = sum(int(a.get('failed', 0)) + int(a.get('errors', 0)) for a in r)
print(f"{p} passed, {f} failed")
sys.exit(1 if f or not p else 0)
PY
exit $status
