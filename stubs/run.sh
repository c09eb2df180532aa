#!/usr/bin/env bash
# Runs a command (a program's exe, or the tests) with what the programs need here: MONO_IOMAP for
# the code's backslash paths, and the pty modem-line library (built here with gcc) in LD_PRELOAD,
# without which Mono cannot open the probe's serial line. With --probe it first starts the
# probe's stand-in on 127.0.0.1:5150 with its serial line at /tmp/selratec/COM5, if none runs.
set -e
here="$(cd "$(dirname "$0")" && pwd)"
lib="$here/ptyioctl/ptyioctl.so"
[ "$lib" -nt "$here/ptyioctl/ptyioctl.c" ] || gcc -shared -fPIC -O2 -o "$lib" "$here/ptyioctl/ptyioctl.c" -ldl
export LD_PRELOAD="$lib" MONO_IOMAP=all
if [ "$1" = "--probe" ]; then
  shift
  if ! (exec 3<>/dev/tcp/127.0.0.1/5150) 2>/dev/null; then
    mkdir -p /tmp/selratec
    nohup mono "$here/../bin/SelratecProbe.exe" --port 5150 --serial /tmp/selratec/COM5 >/tmp/selratec/probe.log 2>&1 &
    for i in $(seq 50); do [ -e /tmp/selratec/COM5 ] && break; sleep 0.2; done
  fi
fi
case "$1" in
  *.exe) cd "$(dirname "$1")" && exec mono "$(basename "$1")" "${@:2}" ;;
  *) exec "$@" ;;
esac
