#!/usr/bin/env bash
# Starts the database side of MiteRio on this machine, and does only what is still missing:
#   1. PostgreSQL: a cluster of the project's own in bin/pgdata (made with initdb on first use),
#      listening on 127.0.0.1 only;
#   2. the SQL Server stand-in (stubs/SqlServer), built when its sources are newer than its build,
#      serving TDS on the [DB] Server and Port of bin/FkHb.ini;
#   3. the database named by [DB] Database, created with db/schema*.sql and then db/seed*.sql,
#      run through the stand-in's T-SQL translation, when it does not exist yet or when those
#      scripts changed since it was loaded.
# Usage: db/start.sh            start what is not running, create the database when missing
#        db/start.sh --reset    the same, but drop the database and load schema and seed anew
#        db/start.sh --stop     stop the stand-in and PostgreSQL
# Environment: MITERIO_PG_PORT (PostgreSQL's port, default 5433).
set -euo pipefail

ROOT=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)
BIN=$ROOT/bin
MODE=${1:-}

# A value of bin/FkHb.ini: ini SECTION KEY DEFAULT
ini() {
  local v=""
  if [ -f "$BIN/FkHb.ini" ]; then
    v=$(tr -d '\r' < "$BIN/FkHb.ini" | sed 's/^\xEF\xBB\xBF//' | awk -F= -v s="[$1]" -v k="$2" '
      /^[ \t]*\[/ { gsub(/[ \t]/, ""); in_s = ($0 == s); next }
      in_s && $1 ~ "^[ \t]*" k "[ \t]*$" { sub(/^[^=]*=[ \t]*/, ""); sub(/[ \t]+$/, ""); print; exit }')
  fi
  echo "${v:-$3}"
}

HOST=$(ini DB Server 127.0.0.1)
PORT=$(ini DB Port 1433)
DBNAME=$(ini DB Database miterio)
case "$HOST" in *,*) PORT=${HOST#*,}; HOST=${HOST%%,*} ;; esac
PGPORT=${MITERIO_PG_PORT:-5433}
PGDATA=$BIN/pgdata
SQLLOG=$BIN/sqlserver/sqlserver.log
DLL=$BIN/sqlserver/SqlServer.dll
SRC=$ROOT/stubs/SqlServer

pgbin() { ls -d /usr/lib/postgresql/*/bin 2>/dev/null | sort -V | tail -1; }
as_pg() { runuser -u postgres -- "$@"; }
listening() { (exec 3<>"/dev/tcp/$1/$2") 2>/dev/null; }

if [ "$MODE" = "--stop" ]; then
  if [ -f "$BIN/sqlserver/sqlserver.pid" ]; then
    kill "$(cat "$BIN/sqlserver/sqlserver.pid")" 2>/dev/null || true
    rm -f "$BIN/sqlserver/sqlserver.pid"
  fi
  PGB=$(pgbin)
  for d in "$PGDATA" /var/lib/postgresql/miterio-$(echo "$ROOT" | md5sum | cut -c1-8); do
    if [ -n "$PGB" ] && [ -f "$d/PG_VERSION" ]; then as_pg "$PGB/pg_ctl" -D "$d" -m fast stop || true; fi
  done
  exit 0
fi

# One start at a time (the lock is held by flock itself, so no started server inherits it).
mkdir -p "$BIN/sqlserver"
if [ -z "${MITERIO_START_LOCKED:-}" ]; then
  MITERIO_START_LOCKED=1 exec flock -o "$BIN/sqlserver/start.lck" bash "${BASH_SOURCE[0]}" "$@"
fi

# 1. PostgreSQL
PGB=$(pgbin)
if [ -z "$PGB" ]; then
  echo "Installing PostgreSQL ..."
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq postgresql >/dev/null
  PGB=$(pgbin)
fi
# The cluster lives in bin/ unless the postgres user cannot reach that folder.
if ! as_pg test -x "$BIN"; then PGDATA=/var/lib/postgresql/miterio-$(echo "$ROOT" | md5sum | cut -c1-8); fi
PGLOG=$PGDATA/postgresql.log
if [ ! -f "$PGDATA/PG_VERSION" ]; then
  echo "Creating the PostgreSQL cluster in $PGDATA ..."
  install -d -o postgres -g postgres -m 700 "$PGDATA"
  as_pg "$PGB/initdb" -D "$PGDATA" -U postgres -E UTF8 --locale=C.UTF-8 --auth=trust >/dev/null
fi
if ! as_pg "$PGB/pg_ctl" -D "$PGDATA" status >/dev/null 2>&1; then
  echo "Starting PostgreSQL on 127.0.0.1:$PGPORT ..."
  as_pg "$PGB/pg_ctl" -D "$PGDATA" -l "$PGLOG" -w -t 60 \
    -o "-c listen_addresses=127.0.0.1 -p $PGPORT -k $PGDATA" start >/dev/null
fi

# 2. The stand-in
if [ ! -f "$DLL" ] || [ -n "$(find "$SRC" -newer "$DLL" \( -name '*.cs' -o -name '*.sql' -o -name '*.csproj' \) -print -quit)" ]; then
  echo "Building the SQL Server stand-in ..."
  for try in 1 2 3; do
    dotnet build "$SRC/SqlServer.csproj" -v q -nologo >"$BIN/sqlserver/build.log" 2>&1 && break
    if [ "$try" = 3 ]; then cat "$BIN/sqlserver/build.log"; exit 1; fi
    sleep 5
  done
fi
STANDIN=(dotnet "$DLL" --host "$HOST" --port "$PORT" --pg-port "$PGPORT")
PIDFILE=$BIN/sqlserver/sqlserver.pid
if listening "$HOST" "$PORT" && [ -f "$PIDFILE" ] && [ "$DLL" -nt "$PIDFILE" ] && kill "$(cat "$PIDFILE")" 2>/dev/null; then
  echo "Restarting the SQL Server stand-in (it was built anew) ..."
  for _ in $(seq 1 20); do listening "$HOST" "$PORT" || break; sleep 0.5; done
fi
if ! listening "$HOST" "$PORT"; then
  echo "Starting the SQL Server stand-in on $HOST:$PORT ..."
  setsid nohup "${STANDIN[@]}" >>"$SQLLOG" 2>&1 < /dev/null &
  echo $! > "$PIDFILE"
  for _ in $(seq 1 60); do listening "$HOST" "$PORT" && break; sleep 0.5; done
  listening "$HOST" "$PORT" || { echo "The stand-in did not start; see $SQLLOG"; exit 1; }
fi

# 3. The database
shopt -s nullglob
SCRIPTS=("$ROOT"/db/schema*.sql "$ROOT"/db/seed*.sql)
"${STANDIN[@]}" --create "$DBNAME" ${MODE:+"$MODE"} "${SCRIPTS[@]}"

echo "Database $DBNAME on $HOST:$PORT (PostgreSQL 127.0.0.1:$PGPORT)."
echo "Logs: $SQLLOG and $PGLOG"
