#!/usr/bin/env bash
# Installs what is missing (Mono and Xvfb from Debian), builds the whole suite and runs every
# test assembly under Mono, each in a display of its own and with a fresh registry folder.
set -euo pipefail
cd "$(dirname "$0")/.."

if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete xvfb >/dev/null
fi

tests=(001_AxOposCashDrawerCCO/tests/AxOposCashDrawer_CCO.Tests
       002_CyleBex/tests/CyleBex.Tests
       003_USBProConfigure/tests/USBProConfigure.Tests)

for t in "${tests[@]}"; do
    dotnet build -nologo -v q "$t".*proj
done

runner=$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
log=$(mktemp)
status=0
for t in "${tests[@]}"; do
    registry=$(mktemp -d)
    MONO_REGISTRY_PATH="$registry" MONO_IOMAP=all xvfb-run -a -s "-screen 0 1024x768x24" \
        mono "$runner" "$(dirname "$t")/bin/Debug/net48/$(basename "$t").dll" -parallel none -noappdomain \
        | tee -a "$log" || status=1
    rm -rf "$registry"
done

awk -F'[:,] *' '/Total: /{ for (i = 1; i < NF; i++) { if ($i ~ /Total$/) total += $(i+1); if ($i ~ /Errors$|Failed$/) failed += $(i+1); if ($i ~ /Skipped$/) skipped += $(i+1) } }
    END { printf "%d passed, %d failed, %d skipped\n", total - failed - skipped, failed, skipped }' "$log"
rm -f "$log"
exit $status
