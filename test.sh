#!/usr/bin/env bash
# Builds the whole solution and runs every test assembly with xunit's console runner under
# Mono and Xvfb; exits non-zero on a build error or any failed test.
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build All.slnx -nologo -v q -clp:ErrorsOnly || exit 1
runner="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
mapfile -t dlls < <(ls -1 */tests/bin/Debug/*.Tests.dll stubs/*/tests/bin/Debug/*.Tests.dll 2>/dev/null)
[ ${#dlls[@]} -gt 0 ] || { echo "no test assemblies"; exit 1; }
log=$(mktemp)
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" "${dlls[@]}" -parallel none -noshadow 2>&1 | tee "$log"
rc=${PIPESTATUS[0]}
awk '/Total: *[0-9]+, Errors/ {
       for (k = 1; k <= NF; k++) { v = $(k + 1); gsub(",", "", v)
         if ($k == "Total:") t += v; if ($k == "Errors:") e += v; if ($k == "Failed:") f += v; if ($k == "Skipped:") s += v } }
     END { printf "%d passed, %d failed, %d skipped\n", t - e - f - s, f + e, s }' "$log"
rm -f "$log"
exit $rc
