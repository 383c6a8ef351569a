#!/usr/bin/env bash
# Builds the suite and its test projects, then runs every tests/*/ assembly with the xunit console
# runner under Mono, inside a virtual X display (the WinForms parts need one).
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build Suite.slnx -nologo -v q
dlls=()
for p in tests/*/*.vbproj; do
  dotnet build "$p" -nologo -v q
  n=$(basename "$p" .vbproj)
  dlls+=("$(dirname "$p")/bin/Debug/$n.dll")
done
runner=$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48" -name xunit.console.exe | head -1)
export MONO_IOMAP=all
# The panels open the ECU database of the per-user setting: point it at the stand-in.
bash stubs/setup-database.sh
status=0
# One test class at a time: WinForms under Mono (X11, fonts) is not safe from two threads at once.
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" "${dlls[@]}" -noshadow -parallel none 2>&1 | tee /tmp/xunit-out.txt || status=$?
awk '/Total: +[0-9]+/ { gsub(",", ""); for (i = 1; i <= NF; i++) { if ($i == "Total:") t += $(i+1); if ($i == "Failed:") f += $(i+1); if ($i == "Errors:") e += $(i+1) } }
     END { printf "%d passed, %d failed\n", t - f - e, f + e }' /tmp/xunit-out.txt
exit $status
