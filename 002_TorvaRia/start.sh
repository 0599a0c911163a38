#!/bin/bash
# Builds TorvaRia, the stand-in instrument (stubs/OtdrStandIn) and the pty shim (stubs/ptyshim.c),
# starts the stand-in on a virtual serial port, then TorvaRia on that port under $DISPLAY.
# The stand-in keeps this terminal as its console (help, status, quit).
#   bash 002_TorvaRia/start.sh [PORT]          (PORT defaults to /tmp/torvaria-port)
#   xvfb-run -a bash 002_TorvaRia/start.sh     (headless)
set -e
cd "$(dirname "$0")/.."
port=${1:-/tmp/torvaria-port}
gcc -shared -fPIC -O2 -o stubs/ptyshim.so stubs/ptyshim.c -ldl
dotnet build -nologo -v q 002_TorvaRia/src/TorvaRia.vbproj
dotnet build -nologo -v q stubs/OtdrStandIn/OtdrStandIn.vbproj
rm -f "$port"
(
  while [ ! -e "$port" ]; do sleep 0.2; done
  LD_PRELOAD=$PWD/stubs/ptyshim.so exec mono 002_TorvaRia/src/bin/Debug/net48/TorvaRia.exe "$port"
) &
exec mono stubs/OtdrStandIn/bin/Debug/net48/OtdrStandIn.exe "$port"
