#!/usr/bin/env bash
# Builds both parts and runs all their tests (net48, under Mono) against the web service stand-in,
# which it sets up, starts in the background and stops afterwards.
set -u
cd "$(dirname "$0")"
# altaRio reads its mode and the key shared with the service from the environment
export ALTARIO_DEBUG_MODE=LocalHost ALTARIO_CHIAVE_CONDIVISA=YOUR_SHARED_KEY
bash stubs/setup.sh || exit 1
dotnet build stubs -v q -nologo || exit 1
dotnet stubs/bin/Debug/net10.0/AttendanceService.dll stubs &
stub=$!
trap 'kill $stub 2>/dev/null' EXIT
for _ in $(seq 60); do (exec 3<>/dev/tcp/127.0.0.1/44399) 2>/dev/null && break; sleep 1; done

log=$(mktemp)
status=0
for project in 001_altaRio/tests 002_cytaVan/tests; do
  dotnet test "$project" 2>&1 | tee -a "$log"
  [ "${PIPESTATUS[0]}" -eq 0 ] || status=1
done
echo "== examples"
dotnet build 001_altaRio/example -v q -nologo >/dev/null &&
  mono 001_altaRio/example/bin/Debug/net48/altaRio.Example.exe C001 01234567890 2026-10-01 2026-11-30 "$(mktemp -d)" || status=1
dotnet build 002_cytaVan/example -v q -nologo >/dev/null &&
  mono 002_cytaVan/example/bin/Debug/net48/cytaVan.Example.exe "SN-$$" 0000001001 "$(mktemp -d)" || status=1
grep -E '^(Passed|Failed)!' "$log" | sed -E 's/.*Failed: *([0-9]+), Passed: *([0-9]+).*/\1 \2/' |
  awk '{f+=$1; p+=$2} END {printf "%d passed, %d failed\n", p, f}'
rm -f "$log"
exit $status
