#!/usr/bin/env bash
# Builds the program and its tests and runs every test under Xvfb, with a time limit.
# The stand-ins must be up first: stubs/pg.sh (database) and stubs/printer.sh (printer).
set -uo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/CsvImportScreen.Tests.vbproj -nologo -v q || exit 1
cd tests/bin/Debug/net48
out=$(mktemp)
MONO_IOMAP=all timeout 1200 xvfb-run -a -s "-screen 0 1280x1024x24" \
  mono xunit.console.exe CsvImportScreen.Tests.dll -parallel none -noappdomain 2>&1 | tee "$out"
rc=${PIPESTATUS[0]}
read -r total errors failed skipped < <(sed -nE 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \2 \3 \4/p' "$out")
rm -f "$out"
[ -n "${total:-}" ] || { echo "0 passed, 1 failed"; exit 1; }
echo "$((total - errors - failed - skipped)) passed, $((errors + failed)) failed"
exit "$rc"
