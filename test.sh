#!/usr/bin/env bash
# Builds the whole solution and runs the test assembly of each of its test projects with xunit's
# console runner under Mono and Xvfb, one runner process an assembly (WinForms state does not
# carry from one part's tests to the next); exits non-zero on a build error or any failed test.
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build All.slnx -nologo -v q -clp:ErrorsOnly || exit 1
# The console runner is copied into each test assembly's own output folder and started there, so
# the program folder the code sees (Application.ExecutablePath) holds the files the build ships.
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48"
# The test assemblies of the solution's test projects (NNN_Name/tests/Name.Tests.*proj).
mapfile -t dlls < <(grep -o 'Path="[^"]*/tests/[^"]*\.Tests\.[a-z]*proj"' All.slnx | sed -E 's#Path="(.*)/([^/]*)\.[a-z]*proj"#\1/bin/Debug/\2.dll#')
[ ${#dlls[@]} -gt 0 ] || { echo "no test assemblies"; exit 1; }
log=$(mktemp)
rc=0
for dll in "${dlls[@]}"; do
  cp -n "$runner"/* "$(dirname "$dll")/"
  timeout 900 xvfb-run -a -s "-screen 0 1280x1024x24" mono "$(dirname "$dll")/xunit.console.exe" "$dll" -parallel none -noshadow 2>&1 | tee -a "$log"
  r=${PIPESTATUS[0]}
  [ "$r" -eq 0 ] || { echo "FAILED ($r): $dll"; rc=1; }
done
awk '/Total: *[0-9]+, Errors/ {
       for (k = 1; k <= NF; k++) { v = $(k + 1); gsub(",", "", v)
         if ($k == "Total:") t += v; if ($k == "Errors:") e += v; if ($k == "Failed:") f += v; if ($k == "Skipped:") s += v } }
     END { printf "%d passed, %d failed, %d skipped\n", t - e - f - s, f + e, s }' "$log"
rm -f "$log"
exit $rc
