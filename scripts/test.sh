#!/usr/bin/env bash
# Installs, builds, starts what the tests need, runs all tests and stops what it started.
source "$(dirname "$0")/common.sh" tests/CTHarness.Tests.vbproj
log=$(mktemp)
set +e
dotnet test --no-build tests/CTHarness.Tests.vbproj 2>&1 | tee "$log"
rc=${PIPESTATUS[0]}
sed -n 's/.*Failed: *\([0-9]*\), Passed: *\([0-9]*\).*/\2 passed, \1 failed/p' "$log"
exit "$rc"
