#!/bin/bash
# Starts the ticket program (002_alneRiaPrintApp) on the current DISPLAY: the database stand-in if
# it isn't running, CUPS-PDF as default printer (tickets go to ~/PDF), a build if the program is
# missing or older than its sources, then the program under Mono with MONO_IOMAP=all.
set -e
cd "$(dirname "$0")/.."
SRC=002_alneRiaPrintApp/src
EXE=$SRC/bin/Debug/net48/alneRiaPrintApp.exe
bash scripts/setup.sh
bash scripts/start-db.sh
if [ ! -f $EXE ] || [ -n "$(find $SRC stubs/PointOfService stubs/DotNetBarcode -newer $EXE \( -name '*.vb' -o -name '*.vbproj' -o -name '*.config' \) | grep -v '/obj/' | head -1)" ]; then
    flock /tmp/alneria-build.lock dotnet build $SRC/alneRiaPrintApp.vbproj -nologo -v q
fi
if [ -z "$DISPLAY" ]; then
    echo "DISPLAY is not set: the ticket program needs an X display" >&2
    exit 1
fi
export MONO_IOMAP=all
exec mono $EXE "$@"
