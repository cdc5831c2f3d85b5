#!/usr/bin/env bash
# Serves the page on a new database of its own (.run/test), runs the tests against it, then stops what it started.
set -euo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
export RUN_DIR="$root/.run/test"
rm -rf "$RUN_DIR"

bash "$root/scripts/serve.sh" &
serve=$!
trap 'kill $serve; wait $serve' EXIT

# the first request compiles the page's markup
for _ in $(seq 180); do
  curl -sf -o /dev/null http://127.0.0.1:8080/Member_HistoryOfChangeCode.aspx && break
  kill -0 $serve || exit 1
  sleep 1
done

dotnet test "$root/tests/Tests.vbproj" 2>&1 | tee "$RUN_DIR/test.log"
grep -o 'Failed: *[0-9]*, Passed: *[0-9]*' "$RUN_DIR/test.log" | tail -n 1 | sed 's/Failed: *\([0-9]*\), Passed: *\([0-9]*\)/tests: \2 passed, \1 failed/'
