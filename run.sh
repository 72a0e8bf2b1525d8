#!/usr/bin/env bash
# Starts a MiteRio program by name: ./run.sh FkHb (the main menu) or ./run.sh FkHb_<PGID> [more
# arguments]. Starts PostgreSQL and the SQL Server stand-in first when they aren't running, and
# passes the four start arguments KaiCd InpMan Tanmatu TanmatuName from bin/FkHb.ini [Start].
set -euo pipefail
cd "$(dirname "$0")"
name="${1:?usage: ./run.sh FkHb | FkHb_<PGID>}"; shift
db/start.sh
ini() { sed -n "/^\[Start\]/,/^\[/p" bin/FkHb.ini | tr -d '\r' | sed -n "s/^$1=//p" | head -1; }
export MONO_IOMAP=all
cmd=(mono "bin/$name.exe" "$(ini KaiCd)" "$(ini InpMan)" "$(ini Tanmatu)" "$(ini TanmatuName)" "$@")
if [ -n "${DISPLAY:-}" ]; then exec "${cmd[@]}"; else exec xvfb-run -a "${cmd[@]}"; fi
