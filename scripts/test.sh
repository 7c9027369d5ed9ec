#!/usr/bin/env bash
# Installs what is missing, builds everything and runs the tests under Mono in Xvfb against a
# fresh database of the SQL Server stand-in.
source "$(dirname "$0")/common.sh"
DB_FILE="$(mktemp -d)/test.db"
start_database

OUT=tests/bin/Release/net48
# The runner sits beside the tests, so that the entry assembly's folder holds the control's data.
PACKAGES="$(dotnet nuget locals global-packages --list | sed "s/^[^:]*: //")"
cp "$PACKAGES"/xunit.runner.console/2.9.3/tools/net452/xunit.* "$OUT/"
set +e
(cd "$OUT" && xvfb-run -a mono xunit.console.exe DiagramControl.Tests.dll -noappdomain -parallel none "$@") | tee "$OUT/result.txt"
STATUS=${PIPESTATUS[0]}
set -e
# The plain closing line: "N passed, N failed, N skipped".
grep -E "Total: [0-9]+" "$OUT/result.txt" | tail -1 | \
    sed -E 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \2 \3 \4/' | \
    { read -r total errors failed skipped; echo "$((total - errors - failed - skipped)) passed, $((errors + failed)) failed, $skipped skipped"; }
exit $STATUS
