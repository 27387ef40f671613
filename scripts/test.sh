#!/usr/bin/env bash
# Builds everything, starts the private database (fresh), runs all tests; prints `N passed, N failed`.
set -uo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build Sysazo.Incentive.slnx -v q -nologo || exit 1
DB_DIR=.db/test DB_PORT=3317 scripts/db.sh fresh || exit 1
runner=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe 2>/dev/null)
passed=0; failed=0; rc=0
for dll in tests/*/bin/Debug/net48/*.Tests.dll; do
  [ -f "$dll" ] || continue
  out=$(mono "$runner" "$dll" 2>&1); r=$?
  echo "$out"
  line=$(echo "$out" | grep -E "^=== TEST EXECUTION SUMMARY|Total: [0-9]+" | tail -1)
  t=$(echo "$line" | sed -nE 's/.*Total: ([0-9]+).*/\1/p'); e=$(echo "$line" | sed -nE 's/.*Errors: ([0-9]+).*/\1/p')
  f=$(echo "$line" | sed -nE 's/.*Failed: ([0-9]+).*/\1/p'); s=$(echo "$line" | sed -nE 's/.*Skipped: ([0-9]+).*/\1/p')
  t=${t:-0}; e=${e:-0}; f=${f:-0}; s=${s:-0}
  [ -z "$line" ] && e=1
  passed=$((passed + t - f - s)); failed=$((failed + f + e))
  [ $r -ne 0 ] && rc=1
done
echo "$passed passed, $failed failed"
[ $failed -eq 0 ] && [ $rc -eq 0 ]
