#!/usr/bin/env bash
# Starts a simulated device (stubs/DeviceSimulator, not a real one) behind a pseudo-terminal
# linked at PORT, until stopped. The applied load is read from LOADFILE (default
# /tmp/<port name>.load), which can be rewritten while it runs.
# Usage: stubs/simulate.sh PORT MODEL [LOADFILE]    e.g. stubs/simulate.sh /dev/ttyUSB0 DQ4000
set -euo pipefail
cd "$(dirname "$0")/.."
exe=$PWD/stubs/DeviceSimulator/bin/Debug/DeviceSimulator.exe
[ -f "$exe" ] || dotnet build stubs/DeviceSimulator -nologo -v q -clp:ErrorsOnly >&2
exec socat PTY,link="$1",raw,echo=0 EXEC:"mono $exe $2 ${3:-/tmp/$(basename "$1").load}"
