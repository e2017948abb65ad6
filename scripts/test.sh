#!/usr/bin/env bash
# Installs what is needed (Debian packages), builds, starts the site with its stand-ins
# (scripts/start.sh), runs the tests and stops the site again.
set -euo pipefail
cd "$(dirname "$0")/.."
bash scripts/start.sh
trap 'bash scripts/start.sh stop' EXIT
out=$(mktemp)
set +e
dotnet test tests/SYBEVANModulesLogIn.Tests --nologo 2>&1 | grep -v "warning BC" | tee "$out"
rc=${PIPESTATUS[0]}
set -e
sed -nE 's/.*Failed: +([0-9]+), Passed: +([0-9]+).*/\2 passed, \1 failed/p' "$out" | tail -n 1
exit "$rc"
