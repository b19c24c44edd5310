#!/usr/bin/env bash
# Builds everything, starts what the tests talk to (the automation server over the CSR stand-ins,
# the serial OUT, the SSH peer), runs the tests under Xvfb and stops what it started.
set -eu
cd "$(dirname "$0")"
root=$PWD
export MONO_IOMAP=all
export LD_LIBRARY_PATH="$root/stubs/lib${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"

make -s -C stubs/csr
sh stubs/usb/build.sh
sh stubs/serial/build.sh
dotnet build -v q -nologo LorroTro.sln

pids=()
cleanup() {
  for p in "${pids[@]}"; do pkill -P "$p" 2>/dev/null || true; kill "$p" 2>/dev/null || true; done
  sh stubs/stop-links.sh >/dev/null 2>&1 || true
}
trap cleanup EXIT

# The server: a second start exits at once, so one that already runs is used as it is.
(cd 001_LorroTroAppLauncherServer/src/bin/Debug/net48 && exec xvfb-run -a mono LorroTroAppLauncherServer.exe) &
pids+=($!)
for _ in $(seq 50); do ss -ltn | grep -q ':7788 ' && break; sleep 0.2; done

# The serial OUT on a socat pty pair and the SSH peer (needs root for its test account).
sh stubs/start-links.sh
export PATH="$root/stubs/bin:$PATH" LD_PRELOAD="$root/stubs/lib/libptymodem.so"

set -o pipefail
xvfb-run -a dotnet test --no-build -nologo LorroTro.sln | tee /dev/stderr |
  sed -n 's/.*Failed: *\([0-9]*\), Passed: *\([0-9]*\), Skipped: *\([0-9]*\).*/\2 passed, \1 failed, \3 skipped/p'
