#!/usr/bin/env bash
# Builds every project and runs every test under Mono; ends with a line "N passed, N failed".
set -euo pipefail
cd "$(dirname "$0")"
# The Windows Forms tests need a display.
if [ -z "${DISPLAY:-}" ]; then exec xvfb-run -a bash "$0" "$@"; fi
dotnet build Zavpit.slnx -nologo -v q
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
runner="$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
results=$(mktemp -d)
status=0
for tests in Zavpit/tests/bin/Debug/net48/Zavpit.Tests.dll Zavpit5/tests/bin/Debug/net48/Zavpit5.Tests.dll; do
  timeout 600 mono "$runner" "$tests" -noshadow -xml "$results/$(basename "$tests").xml" || status=1
done
cat "$results"/*.xml | grep -o '<assembly [^>]*>' | awk '
  { match($0, /passed="[0-9]+"/); p += substr($0, RSTART + 8, RLENGTH - 9)
    match($0, /failed="[0-9]+"/); f += substr($0, RSTART + 8, RLENGTH - 9) }
  END { printf "%d passed, %d failed\n", p, f }'
exit $status
