#!/usr/bin/env bash
# Installs what a new Debian machine lacks to build, run and test MiteRio (PostgreSQL and the .NET
# SDK are on the machine image).
set -euo pipefail
need=""
command -v mono >/dev/null || need="$need mono-complete"
[ -e /usr/lib/libgdiplus.so ] || [ -e /usr/lib/x86_64-linux-gnu/libgdiplus.so.0 ] || need="$need libgdiplus"
command -v xvfb-run >/dev/null || need="$need xvfb xauth"
command -v xdotool >/dev/null || need="$need xdotool"
fc-list 2>/dev/null | grep -qi ipa || need="$need fonts-ipafont-gothic"
if [ -n "$need" ]; then
  SUDO=""; [ "$(id -u)" = 0 ] || SUDO=sudo
  $SUDO apt-get update
  DEBIAN_FRONTEND=noninteractive $SUDO apt-get install -y $need
fi
