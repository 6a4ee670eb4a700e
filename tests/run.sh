#!/usr/bin/env bash
# Builds everything, then runs the tests under Mono in a virtual X display and prints
# "N passed, N failed" from the runner's XML results.
set -uo pipefail
cd "$(dirname "$0")/.."
dotnet build MainMenu.sln -nologo -v q -clp:ErrorsOnly || exit 1
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
results=$(mktemp --suffix=.xml)
MONO_IOMAP=all timeout 1800 xvfb-run -a mono "$packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" \
    tests/bin/Debug/net48/MainMenu.Tests.dll -parallel none -noshadow -xml "$results"
count() { grep -o -m1 "<assembly [^>]* $1=\"[0-9]*\"" "$results" | sed -E 's/.*"([0-9]+)"$/\1/'; }
passed=$(count passed); failed=$(count failed); errors=$(count errors)
[ -n "$passed" ] || { echo "0 passed, 1 failed"; exit 1; }
echo "$passed passed, $((failed + ${errors:-0})) failed"
[ "$((failed + ${errors:-0}))" -eq 0 ] && [ "$passed" -gt 0 ]
