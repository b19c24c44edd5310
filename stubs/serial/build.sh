#!/bin/sh
# Builds the pty modem-line stand-in (ptymodem.c) to stubs/lib/libptymodem.so, for LD_PRELOAD.
set -e
cd "$(dirname "$0")"
mkdir -p ../lib
gcc -shared -fPIC -O2 -Wall -o ../lib/libptymodem.so ptymodem.c -ldl
