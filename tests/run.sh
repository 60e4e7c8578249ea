#!/usr/bin/env bash
# Builds the program and its tests, and runs the tests under Xvfb against a new, empty registry.
# Prints "N passed, N failed" last; exits non-zero when a test fails.
set -uo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/StartupManager.Tests.vbproj -nologo -v q || exit 1
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
runner="$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
scratch=$(mktemp -d)
MONO_IOMAP=all MONO_REGISTRY_PATH="$scratch/registry" HOME="$scratch" \
  xvfb-run -a mono "$runner" tests/bin/Debug/net48/StartupManager.Tests.dll -parallel none 2>&1 | tee "$scratch/out"
summary=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' "$scratch/out" | tail -1)
rm -rf "$scratch"
read -r total errors failed skipped <<<"$(tr -dc '0-9 ' <<<"$summary")"
failed=$(( ${failed:-0} + ${errors:-1} ))
echo "$(( ${total:-0} - failed - ${skipped:-0} )) passed, $failed failed"
[ -n "$summary" ] && [ "$failed" -eq 0 ]
