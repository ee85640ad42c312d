#!/usr/bin/env bash
# Builds the program, the stand-ins and the tests, starts the stand-in plotter queue and an Xvfb
# display, and runs the tests with mono in a new home (no trial, settings or log yet). Ends with
# the line "N passed, N failed" and fails when a test fails.
set -uo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/BatchDGN.Tests/BatchDGN.Tests.vbproj -v q -nologo || exit 1
bash stubs/plotter.sh || exit 1
RUNNER="$(dotnet nuget locals global-packages --list | sed 's/^[^:]*: *//')/nunit.consolerunner/3.16.3/tools/nunit3-console.exe"
TESTS="$PWD/tests/BatchDGN.Tests/bin/Debug/net48/BatchDGN.Tests.dll"
for NUMBER in $(seq 90 199); do [ -e /tmp/.X$NUMBER-lock ] || break; done
Xvfb :$NUMBER -screen 0 1280x1024x24 -nolisten tcp > /dev/null 2>&1 &
XVFB=$!
trap 'kill $XVFB' EXIT
export DISPLAY=:$NUMBER HOME="$(mktemp -d)" MONO_IOMAP=all MONO_WINFORMS_XIM_STYLE=disabled
for i in $(seq 100); do xdotool getdisplaygeometry > /dev/null 2>&1 && break; sleep 0.1; done
mono "$RUNNER" "$TESTS" --inprocess --labels=Before --noresult --work="$HOME" 2>&1 | tee "$HOME/tests.log"
PASSED=$(sed -n 's/.*Test Count: [0-9]*, Passed: \([0-9]*\), Failed: \([0-9]*\).*/\1/p' "$HOME/tests.log")
FAILED=$(sed -n 's/.*Test Count: [0-9]*, Passed: \([0-9]*\), Failed: \([0-9]*\).*/\2/p' "$HOME/tests.log")
echo "${PASSED:-0} passed, ${FAILED:-1} failed"
[ -n "$PASSED" ] && [ "$FAILED" = 0 ]
