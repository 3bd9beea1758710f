#!/usr/bin/env bash
# Builds CydeLin and starts it with two simulated devices (stubs/simulate.sh, not real ones): an
# iLoad on /dev/ttyUSB20 (firmware FIRMWARE, default v9C) and a DQ4000 on /dev/ttyUSB21; their
# applied loads are read from /tmp/ttyUSB20.load and /tmp/ttyUSB21.load. Without a display it
# opens a virtual one (Xvfb on DISPLAY :${XVFB:-99}) with a window manager (openbox): the splash
# starts its scan once it is activated. The simulators stop when CydeLin ends.
set -euo pipefail
cd "$(dirname "$0")/.."
[ -e /dev/snd ] || export ALSA_CONFIG_PATH=$PWD/alsa-null.conf
dotnet build CydeLin/src -nologo -v q -clp:ErrorsOnly
dotnet build stubs/DeviceSimulator -nologo -v q -clp:ErrorsOnly
pids=()
trap 'kill "${pids[@]}" 2>/dev/null' EXIT
stubs/simulate.sh /dev/ttyUSB20 "iLoad-${FIRMWARE:-v9C}" & pids+=($!)
stubs/simulate.sh /dev/ttyUSB21 DQ4000 & pids+=($!)
if [ -z "${DISPLAY:-}" ]; then
  export DISPLAY=:${XVFB:-99}
  Xvfb "$DISPLAY" -screen 0 1280x800x24 -nolisten tcp & pids+=($!)
  sleep 1
  openbox & pids+=($!)
fi
while [ ! -e /dev/ttyUSB20 ] || [ ! -e /dev/ttyUSB21 ]; do sleep 0.2; done
mono CydeLin/src/bin/Debug/CydeLin.exe "$@"
