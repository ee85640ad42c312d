#!/usr/bin/env bash
# Builds the program, the stand-ins and the tests, starts the stand-in plotter queue and runs the
# tests with mono under Xvfb, in a new home (no trial, settings or log yet). Ends with the line
# "N passed, N failed" and fails when a test fails.
set -uo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/BatchDGN.Tests/BatchDGN.Tests.vbproj -v q -nologo || exit 1
bash stubs/plotter.sh || exit 1
RUNNER="$(dotnet nuget locals global-packages --list | sed 's/^[^:]*: *//')/nunit.consolerunner/3.16.3/tools/nunit3-console.exe"
TESTS="$PWD/tests/BatchDGN.Tests/bin/Debug/net48/BatchDGN.Tests.dll"
export HOME="$(mktemp -d)" MONO_IOMAP=all
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$RUNNER" "$TESTS" --noresult --work="$HOME" 2>&1 | tee "$HOME/tests.log"
PASSED=$(sed -n 's/.*Test Count: [0-9]*, Passed: \([0-9]*\), Failed: \([0-9]*\).*/\1/p' "$HOME/tests.log")
FAILED=$(sed -n 's/.*Test Count: [0-9]*, Passed: \([0-9]*\), Failed: \([0-9]*\).*/\2/p' "$HOME/tests.log")
echo "${PASSED:-0} passed, ${FAILED:-1} failed"
[ -n "$PASSED" ] && [ "$FAILED" = 0 ]
