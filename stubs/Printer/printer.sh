#!/bin/sh
# Stand-in for the Bluetooth label printer on COM2: printer.sh FOLDER FILE
# Makes a pseudo-terminal linked as FOLDER/COM2 (the program opens "COM2" from its current
# folder) and appends every byte written to it to FILE; prints socat's pid. The program that
# prints must run with LD_PRELOAD=<this folder>/bin/libptymodem.so (built here on first use).
here=$(cd "$(dirname "$0")" && pwd)
[ -f "$here/bin/libptymodem.so" ] || { mkdir -p "$here/bin" && gcc -shared -fPIC -O2 -o "$here/bin/libptymodem.so" "$here/ptymodem.c" -ldl; } || exit 1
socat -u "pty,link=$1/COM2,raw,echo=0,ignoreeof" "OPEN:$2,creat,append" </dev/null >/dev/null 2>&1 &
echo $!
i=0; while [ ! -e "$1/COM2" ] && [ $i -lt 50 ]; do sleep 0.1; i=$((i+1)); done
