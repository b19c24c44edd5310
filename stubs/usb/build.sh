#!/bin/sh
# Builds the CSR BlueCore USB driver stand-in (kernel32.c) to stubs/lib/libkernel32.so.
set -e
cd "$(dirname "$0")"
mkdir -p ../lib
gcc -shared -fPIC -O2 -Wall -o ../lib/libkernel32.so kernel32.c
