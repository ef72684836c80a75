#!/bin/bash
# Builds the solution and runs every test under Mono. MsgBox needs an X display: the tests run
# under Xvfb, and each dialog is answered with its default button (Return) by xdotool.
set -e
cd "$(dirname "$0")"
# The stand-ins' line is always /dev/ttyUSB0: a second run on this machine waits for the first.
# No process that may outlast this script holds the lock (9>&-).
exec 9>/tmp/backend-tests.lock
flock 9
export MONO_IOMAP=all LC_CTYPE=de_DE.ISO-8859-1
dotnet build Backend.sln -v q -nologo 9>&-
# The serial line: Mono's SerialPort opens the pty that socat links as /dev/ttyUSB0 through this shim.
gcc -shared -fPIC -o stubs/serial/ptyshim.so stubs/serial/ptyshim.c -ldl
export LD_PRELOAD=$PWD/stubs/serial/ptyshim.so
# RTS and DTR changes reach the decoder programmer stand-in through this FIFO.
export PTY_LINES=/tmp/ptylines.$$
export DISPLAY=:${TEST_DISPLAY:-97}
# -noreset: when one test process closes its display, the server does not reset while the next opens it.
Xvfb "$DISPLAY" -screen 0 1024x768x24 -noreset >/dev/null 2>&1 9>&- &
XVFB=$!
( while sleep 0.5; do xdotool key Return >/dev/null 2>&1; done ) 9>&- &
KEYS=$!
trap 'kill $KEYS $XVFB 2>/dev/null; wait $XVFB || true; rm -f $PTY_LINES' EXIT
for i in $(seq 50); do xdotool getmouselocation >/dev/null 2>&1 && break; sleep 0.2; done
# The port scans write to every listed port: they run where /dev/ttyS0, the machine's own port, is
# hidden behind /dev/null.
unshare -m sh -c 'mount --bind /dev/null /dev/ttyS0 && exec dotnet test Backend.sln --no-build -nologo -m:1' 9>&-
