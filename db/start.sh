#!/usr/bin/env bash
# Starts the MT2501 PostgreSQL cluster on loopback (made once in $MT2501_PGDATA, /tmp/mt2501-pgdata by
# default), at the port of the connection string in src/INI/初期設定.xml, and loads db/schema.sql and
# then every further SQL file named: db/start.sh tests/data.sql
set -e
here=$(cd "$(dirname "$0")" && pwd)
PORT=$(grep -a -o 'Port=[0-9]*' "$here/../src/INI/初期設定.xml" | cut -d= -f2)
DATA=${MT2501_PGDATA:-/tmp/mt2501-pgdata}
BIN=/usr/lib/postgresql/15/bin
as_pg() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }
if [ ! -f "$DATA/PG_VERSION" ]; then
  mkdir -p "$DATA"
  [ "$(id -u)" = 0 ] && chown postgres "$DATA"
  as_pg "$BIN/initdb" -D "$DATA" -U mt2501 --auth=trust -E UTF8 --locale=C.UTF-8 >/dev/null
fi
# A server of this cluster that is still ending, or lock files that an ended one left, must not be
# taken for a running server: wait until it answers, or start it once no server of the cluster is left.
for i in $(seq 30); do
  "$BIN/pg_isready" -q -h 127.0.0.1 -p "$PORT" && break
  if ! pgrep -f "postgres -D $DATA " >/dev/null; then
    rm -f "$DATA/postmaster.pid" "/tmp/.s.PGSQL.$PORT.lock"
    as_pg "$BIN/pg_ctl" -D "$DATA" -o "-p $PORT -k /tmp -c listen_addresses=127.0.0.1" -l "$DATA/server.log" -w start >/dev/null
  else
    sleep 1
  fi
done
psql="psql -X -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -p $PORT -U mt2501"
$psql -d postgres -tAc "SELECT 1 FROM pg_database WHERE datname = 'mt2501'" | grep -q 1 || $psql -d postgres -c "CREATE DATABASE mt2501"
for f in "$here/schema.sql" "$@"; do
  $psql -d mt2501 -f "$f"
done
echo "PostgreSQL ready on 127.0.0.1:$PORT"
