#!/usr/bin/env bash
# Builds both parts and runs all their tests (net48, under Mono).
set -u
cd "$(dirname "$0")"
log=$(mktemp)
status=0
for project in 001_altaRio/tests 002_cytaVan/tests; do
  dotnet test "$project" 2>&1 | tee -a "$log"
  [ "${PIPESTATUS[0]}" -eq 0 ] || status=1
done
grep -E '^(Passed|Failed)!' "$log" | sed -E 's/.*Failed: *([0-9]+), Passed: *([0-9]+).*/\1 \2/' |
  awk '{f+=$1; p+=$2} END {printf "%d passed, %d failed\n", p, f}'
rm -f "$log"
exit $status
