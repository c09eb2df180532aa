#!/usr/bin/env bash
# Runs a command (a program's exe, or the tests) with what the programs need here: MONO_IOMAP for
# the code's backslash paths, and the pty modem-line library (built here with gcc) in LD_PRELOAD,
# without which Mono cannot open the probe's serial line. With --probe it first starts the
# probe's stand-in on 127.0.0.1:5150 with its serial line at /tmp/selratec/COM5, and with --web
# the web services' stand-in on 127.0.0.1:5160, pointing PCI.exe's records address at it; each
# only if none runs.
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
if [ "$1" = "--web" ]; then
  shift
  if ! (exec 3<>/dev/tcp/127.0.0.1/5160) 2>/dev/null; then
    mkdir -p /tmp/selratec
    nohup mono "$here/../bin/SelratecWeb.exe" --port 5160 >/tmp/selratec/web.log 2>&1 &
    for i in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/5160) 2>/dev/null && break; sleep 0.2; done
  fi
  sed -i 's#https://www.vendor.example/#http://127.0.0.1:5160/#' "$here/../bin/PCI.exe.config"
fi
case "$1" in
  *.exe) cd "$(dirname "$1")" && exec mono "$(basename "$1")" "${@:2}" ;;
  *) exec "$@" ;;
esac
