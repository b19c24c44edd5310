#!/bin/sh
# Starts what the link tests (tests/LinkTests.vb) talk to, as root:
# - a serial port with the OUT on it: a socat pty pair whose ends are the symlinks COM<n> (the port
#   the library opens, relative to the current directory) and OUT<n> in $OUT_SERIAL_DIR (default
#   $TMPDIR/out-links), n = $OUT_SERIAL_PORT (default 1), and the OUT program (stubs/out) on OUT<n>;
# - the SSH peer (stubs/ssh/setup.sh: $OUT_SSH_USER / $OUT_SSH_PASSWORD).
# Needs stubs/out built (dotnet build stubs/out/OutSimulator.vbproj). stop-links.sh stops both.
set -e
here=$(cd "$(dirname "$0")" && pwd)
sh "$here/stop-links.sh"    # what an earlier run left
dir=${OUT_SERIAL_DIR:-${TMPDIR:-/tmp}/out-links}
port=${OUT_SERIAL_PORT:-1}
mkdir -p "$dir"
socat pty,raw,echo=0,link="$dir/COM$port" pty,raw,echo=0,link="$dir/OUT$port" &
echo $! >"$dir/socat.pid"
for _ in $(seq 50); do [ -e "$dir/OUT$port" ] && break; sleep 0.1; done
mono "$here/out/bin/OutSimulator.exe" serial "$dir/OUT$port" &
echo $! >"$dir/outsim.pid"
sh "$here/ssh/setup.sh"
