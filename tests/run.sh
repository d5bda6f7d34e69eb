#!/usr/bin/env bash
# Builds the program and its tests, runs every test under Mono and Xvfb with the xunit console
# runner, and ends with the line "N passed, N failed". Exits non-zero when the build or a test fails.
set -eu
cd "$(dirname "$0")/SavePasswd.Tests"
dotnet build SavePasswd.Tests.vbproj -nologo -v q
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
runner="$packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
cd bin/Debug/net48
set +e
MONO_IOMAP=all xvfb-run -a mono "$runner" SavePasswd.Tests.exe -noshadow | tee xunit.log
status=${PIPESTATUS[0]}
set -e
summary=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' xunit.log | tail -n 1)
read -r total errors failed skipped <<<"$(echo "$summary" | tr -dc '0-9 ' | tr -s ' ')"
echo "$((total - errors - failed - skipped)) passed, $((failed + errors)) failed"
if [ -z "$summary" ] || [ "$total" -eq 0 ]; then status=1; fi
exit "$status"
