#!/bin/bash
# Stand-in for the power supply's serial port. socat makes a pseudo-terminal pair whose port end
# is /dev/ttyUSB0, which SerialPort.GetPortNames lists, and whose other end, /tmp/ttyUSB0.peer,
# is where a device would sit. ioctl-shim.c, preloaded, lets Mono open a pseudo-terminal on
# current kernels. Runs the command it is given with both in place, then stops socat.
# Usage: stubs/serial-port.sh COMMAND [ARGUMENT...]
here="$(cd "$(dirname "$0")" && pwd)"
gcc -shared -fPIC -o /tmp/ioctl-shim.so "$here/ioctl-shim.c" -ldl || exit 1
socat pty,raw,echo=0,link=/dev/ttyUSB0 pty,raw,echo=0,link=/tmp/ttyUSB0.peer &
trap "kill $!" EXIT
while [ ! -e /dev/ttyUSB0 ]; do sleep 0.1; done
LD_PRELOAD=/tmp/ioctl-shim.so "$@"
