#!/usr/bin/env bash
# Builds everything, then runs each test in a Mono process of its own (the program keeps its state
# in shared globals and may end its process) inside one virtual X display, and prints
# "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")/.."
dotnet build MainMenu.sln -nologo -v q -clp:ErrorsOnly || exit 1
# The runner runs from the tests' folder, so that folder is the program's (Application.StartupPath).
cp "$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')"/xunit.runner.console/2.9.3/tools/net472/* tests/bin/Debug/net48/
export RUNNER=tests/bin/Debug/net48/xunit.console.exe
export MONO_IOMAP=all
# A temporary folder of this run's own (open to the SFTP test's account), so that stopping its
# stand-ins leaves other runs' alone.
export TMPDIR=$(mktemp -d) && chmod 755 "$TMPDIR"
xvfb-run -a bash -c '
# Runs MainMenu.Tests.$class.$method once; on failure shows its report.
run() {
    results=$(mktemp --suffix=.xml)
    timeout 150 mono "$RUNNER" tests/bin/Debug/net48/MainMenu.Tests.dll -parallel none -noshadow \
        -method "MainMenu.Tests.$class.$method" -xml "$results" > "$results.log" 2>&1
    # The stand-ins a test started (its data folder is named after its process) end with it.
    pkill -f "$TMPDIR/trends-tests-" || true
    # Mono may end the runner before it writes the XML (domain finalization timeout); the
    # console still reports every failure as it happens.
    grep -q "passed=\"1\"" "$results" 2>/dev/null && return 0
    [ ! -s "$results" ] && grep -q "Finished: *MainMenu.Tests" "$results.log" && ! grep -q "\[FAIL\]" "$results.log" && return 0
    grep -v "^\s*at " "$results.log" | tail -15
    return 1
}
passed=0; failed=0
for file in tests/*Tests.vb; do
    class=$(sed -n "s/^Public Class \([A-Za-z]*\).*/\1/p" "$file" | head -1)
    for method in $(grep -A1 "<Fact" "$file" | sed -n "s/.*Public Sub \([A-Za-z0-9_]*\).*/\1/p"); do
        # ONLY=Class.Method (or a part of it) runs just the tests whose name holds it.
        [[ "$class.$method" == *"${ONLY:-}"* ]] || continue
        # The UI tests race the windowing of Mono; a failed test is shown and run once more.
        if run || { echo "RETRY $class.$method"; run; }; then
            passed=$((passed + 1)); echo "PASS $class.$method"
        else
            failed=$((failed + 1)); echo "FAIL $class.$method"
        fi
    done
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] && [ "$passed" -gt 0 ]'
