#!/bin/bash
# run-with-devices.sh: start script of the stand-in devices (stubs/). Makes a pseudo-terminal pair
# with socat for each stand-in (photometer, autosampler AS 53, FP 100 pump; stubs/Devices), starts
# them on one end, links the other ends into GARRAVIO's build folder as COM3, COM4 and COM5 (Mono
# opens a port name relative to the working folder; GARRAVIO lists the COMn entries of its working
# folder), and starts GARRAVIO there with stubs/ptyfix preloaded, so that Mono's SerialPort opens a
# pseudo-terminal, and with Mono's machine registry at stubs/Office/registry, whose uninstall entry
# announces the LibreOffice stand-in as installed. Build first: bash build.sh
#
#   bash stubs/run-with-devices.sh [--vis] [--devices-only] [GARRAVIO arguments]
#
#   --vis           the photometer is a VIS device (serial NVIS0400) instead of UV/VIS (NUV0400)
#   --devices-only  start the stand-ins and the COM links only, and wait (tests, other programs)
#
# DEVICES_DIR (default /tmp/garravio-devices) holds the devices' files: sample.txt (the sample in the
# photometer), tray.txt (the autosampler's vials), methods.txt, memory.txt, keypad.txt, devices.log
# (every frame). Change the sample while everything runs, e.g.
#   mono stubs/Devices/bin/Release/net48/Devices.exe set --dir /tmp/garravio-devices cell=10 absorbance=0.5
# GARRAVIO_DIR (default 002_GARRAVIO/src/bin/Release/net48) is where GARRAVIO.exe is started.
# The end of GARRAVIO, or Ctrl-C, stops the stand-ins and removes the links.
set -e
ROOT=$(cd "$(dirname "$0")/.." && pwd)
APP_DIR=${GARRAVIO_DIR:-$ROOT/002_GARRAVIO/src/bin/Release/net48}
DEV_DIR=${DEVICES_DIR:-/tmp/garravio-devices}
SIM=$ROOT/stubs/Devices/bin/Release/net48/Devices.exe
LIB=$ROOT/stubs/ptyfix/bin/libptyfix.so
declare -A PORT=([photometer]=COM3 [autosampler]=COM4 [pump]=COM5)

SIM_ARGS=()
ONLY=0
while [ $# -gt 0 ]; do
  case "$1" in
    --vis) SIM_ARGS+=(--vis); shift ;;
    --devices-only) ONLY=1; shift ;;
    *) break ;;
  esac
done

for tool in socat mono; do
  command -v $tool >/dev/null || { echo "$tool is missing (apt-get install -y socat mono-complete)" >&2; exit 1; }
done
if [ ! -f "$SIM" ] || [ ! -f "$LIB" ]; then
  echo "stand-ins not built: run bash build.sh first" >&2
  exit 1
fi
if [ $ONLY = 0 ] && [ ! -f "$APP_DIR/GARRAVIO.exe" ]; then
  echo "$APP_DIR/GARRAVIO.exe not built: run bash build.sh first" >&2
  exit 1
fi

mkdir -p "$DEV_DIR" "$APP_DIR"
PIDS=()
cleanup() {
  for p in "${PIDS[@]}"; do kill "$p" 2>/dev/null || true; done
  for d in "${!PORT[@]}"; do rm -f "$APP_DIR/${PORT[$d]}"; done
}
trap cleanup EXIT
trap 'exit 130' INT TERM

for d in "${!PORT[@]}"; do
  rm -f "$DEV_DIR/$d.pc" "$DEV_DIR/$d.dev"
  socat pty,raw,echo=0,link="$DEV_DIR/$d.pc" pty,raw,echo=0,link="$DEV_DIR/$d.dev" 2>>"$DEV_DIR/socat.log" &
  PIDS+=($!)
done
for d in "${!PORT[@]}"; do
  for i in $(seq 50); do [ -e "$DEV_DIR/$d.pc" ] && [ -e "$DEV_DIR/$d.dev" ] && break; sleep 0.1; done
  ln -sfn "$DEV_DIR/$d.pc" "$APP_DIR/${PORT[$d]}"
done

mono "$SIM" --dir "$DEV_DIR" --photometer "$DEV_DIR/photometer.dev" --autosampler "$DEV_DIR/autosampler.dev" \
  --pump "$DEV_DIR/pump.dev" "${SIM_ARGS[@]}" >>"$DEV_DIR/devices.log" 2>&1 &
PIDS+=($!)
echo "stand-ins: photometer ${PORT[photometer]}, autosampler ${PORT[autosampler]}, FP 100 pump ${PORT[pump]} in $APP_DIR;" \
  "sample $DEV_DIR/sample.txt, log $DEV_DIR/devices.log"

if [ $ONLY = 1 ]; then
  wait
else
  cd "$APP_DIR"
  RUN=(env LD_PRELOAD="$LIB" MONO_IOMAP="${MONO_IOMAP-all}" MONO_REGISTRY_PATH="${MONO_REGISTRY_PATH-$ROOT/stubs/Office/registry}" mono GARRAVIO.exe "$@")
  if [ -z "$DISPLAY" ]; then RUN=(xvfb-run -a "${RUN[@]}"); fi
  "${RUN[@]}"
fi
