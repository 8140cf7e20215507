#!/usr/bin/env bash
# Starts the example host (eaFormsHost) under Mono, building it first when needed.
# Usage: bash example/run.sh [model file]   (default: ~/eaForms-sample.eap, a sample model made on first use)
set -euo pipefail
model=$(realpath -m "${1:-$HOME/eaForms-sample.eap}")
cd "$(dirname "$0")/.."
if ! command -v mono >/dev/null; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete
fi
exe=example/bin/Debug/net48/eaFormsHost.exe
if [ ! -f "$exe" ] || [ -n "$(find . -path '*/bin' -prune -o -path '*/obj' -prune -o -path ./tests -prune -o \
     \( -name '*.vb' -o -name '*.vbproj' -o -name '*.resx' -o -name '*.settings' -o -name '*.props' \) -newer "$exe" -print -quit)" ]; then
  DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1 dotnet build example/eaFormsHost.vbproj -nologo -v q -clp:ErrorsOnly
fi
export MONO_IOMAP=all
exec mono "$exe" "$model"
