#!/bin/bash
# Sets up the machine (scripts/setup.sh), builds, starts the database stand-in, the web site, an X display
# (Xvfb) when none is set, and runs every test project. Exits non-zero when anything fails.
set -e
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
bash scripts/setup.sh
bash scripts/start-db.sh
bash scripts/start-web.sh

if [ -z "$DISPLAY" ]; then
    export DISPLAY=:93
    if ! pgrep -f "^Xvfb :93 " > /dev/null; then
        rm -f /tmp/.X93-lock /tmp/.X11-unix/X93
        Xvfb $DISPLAY -screen 0 1280x1024x24 -nolisten tcp > /dev/null 2>&1 &
        for i in $(seq 1 40); do [ -e /tmp/.X11-unix/X93 ] && break; sleep 0.25; done
    fi
fi

FAILED=0
run() {
    flock /tmp/alneria-build.lock dotnet build "$1" -nologo -v q || { FAILED=1; return; }
    flock /tmp/alneria-test.lock dotnet test "$1" --no-build -nologo || FAILED=1
}
run 002_alneRiaPrintApp/tests/alneRiaPrintApp.Tests.vbproj
run 001_alneRiaWeb/tests/alneRiaWeb.Tests.vbproj
exit $FAILED
