#!/usr/bin/env bash
# Starts BatchDGN here: builds it when it is not built yet, starts the stand-in plotter queue and
# the ustation stand-in (with the design file given as its active design file), then the program
# with mono. Needs root (cupsd) and a display (DISPLAY, e.g. Xvfb).
set -e
DESIGN_FILE=${1:+$(readlink -f "$1")}
cd "$(dirname "$0")"
if [ ! -f BatchDGN/src/bin/Debug/net48/BatchDGN.exe ] || [ ! -f stubs/ustation/bin/Debug/net48/ustation ]; then
    dotnet build BatchDGN/src/BatchDGN.vbproj -v q -nologo
    dotnet build stubs/ustation/ustation.vbproj -v q -nologo
fi
bash stubs/plotter.sh
pkill -x ustation || true
stubs/ustation/bin/Debug/net48/ustation $DESIGN_FILE &
MONO_IOMAP=all MONO_WINFORMS_XIM_STYLE=disabled mono BatchDGN/src/bin/Debug/net48/BatchDGN.exe
kill %1
