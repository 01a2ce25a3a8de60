#!/usr/bin/env bash
# Stand-in for a serial device: a pseudo-terminal linked as /dev/ttyUSB9 whose far end (socat running
# cat) sends back every byte written to it. It also builds ptymodem.so beside this script, which mono
# must preload (LD_PRELOAD) to open it. Restarts the device if it runs already; socat stays in the
# background.
set -e
here=$(cd "$(dirname "$0")" && pwd)
gcc -shared -fPIC -o "$here/ptymodem.so" "$here/ptymodem.c" -ldl
pkill -f 'link=/dev/ttyUSB9' && sleep 0.5 || true
rm -f /dev/ttyUSB9
socat pty,raw,echo=0,link=/dev/ttyUSB9 exec:cat,pty,raw,echo=0 </dev/null >/dev/null 2>&1 &
for i in $(seq 50); do [ -e /dev/ttyUSB9 ] && exit 0; sleep 0.1; done
echo "loopback device did not start" >&2; exit 1
