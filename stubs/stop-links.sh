#!/bin/sh
# Stops what start-links.sh started (same $OUT_SERIAL_DIR).
here=$(cd "$(dirname "$0")" && pwd)
dir=${OUT_SERIAL_DIR:-${TMPDIR:-/tmp}/out-links}
for f in outsim socat; do
    [ -f "$dir/$f.pid" ] && kill "$(cat "$dir/$f.pid")" 2>/dev/null
    rm -f "$dir/$f.pid"
done
sh "$here/ssh/setup.sh" stop
