#!/usr/bin/env bash
# Builds every project, then runs every test assembly with xunit.console under Mono.
# The last line is 'N passed, N failed'; any build or test failure exits non-zero.
set -euo pipefail
cd "$(dirname "$0")"

# Every project, built with 'dotnet build -c Release' in this order.
PROJECTS=(
  src/App.vbproj
  tests/App.Tests/App.Tests.vbproj
  BillingManager/BillingManager.csproj
  MMISRobot/MMISRobot.csproj
  tests/Billing.Tests/Billing.Tests.csproj
)
# Every test assembly, run by xunit.console.
TESTS=(
  tests/App.Tests/bin/Release/net48/App.Tests.dll
  tests/Billing.Tests/bin/Release/net48/Billing.Tests.dll
)

for project in "${PROJECTS[@]}"; do
  dotnet build -c Release -nologo "$project"
done

packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: *//')
xunit="$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
# Tests that make forms need a display.
display=()
if [ -z "${DISPLAY:-}" ]; then display=(xvfb-run -a); fi

passed=0; failed=0; log=$(mktemp)
for assembly in "${TESTS[@]}"; do
  rc=0
  "${display[@]}" mono "$xunit" "$assembly" -parallel none 2>&1 | tee "$log" || rc=$?
  # e.g. "   App.Tests  Total: 10, Errors: 0, Failed: 0, Skipped: 0, Time: 1.1s"
  summary=$(grep -E 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+' "$log" | tail -1 || true)
  if [ -z "$summary" ]; then
    echo "no test summary from $assembly"; failed=$((failed + 1)); continue
  fi
  read -r total errors fails skipped < <(echo "$summary" | sed -E 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \2 \3 \4/')
  passed=$((passed + total - errors - fails - skipped))
  failed=$((failed + errors + fails))
  if [ "$rc" -ne 0 ] && [ $((errors + fails)) -eq 0 ]; then failed=$((failed + 1)); fi
done
rm -f "$log"
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
