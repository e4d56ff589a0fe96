#!/usr/bin/env bash
# Stand-in (stub) for ORCA's PostgreSQL database, not ORCA itself: makes and starts Debian's
# PostgreSQL in a folder of its own on 127.0.0.1, with role orca (password orca), database orca
# and the tables and sample rows of schema.sql. Enter in ORCA設定: 127.0.0.1, port 54329, orca, orca, orca.
# Stop: runuser -u postgres -- pg_ctl -D /tmp/orca-db stop (ORCA_DB_DIR and ORCA_DB_PORT change folder and port).
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
dir=${ORCA_DB_DIR:-/tmp/orca-db}
port=${ORCA_DB_PORT:-54329}
bin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)
pg() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }

if [ ! -f "$dir/PG_VERSION" ]; then
  mkdir -p "$dir"
  [ "$(id -u)" = 0 ] && chown postgres "$dir"
  pw=$(mktemp); echo orca > "$pw"; chmod 644 "$pw"
  pg "$bin/initdb" -D "$dir" -U orca --pwfile="$pw" --auth=scram-sha-256 -E UTF8 --locale=C.UTF-8 > /dev/null
  rm -f "$pw"
fi
if ! pg "$bin/pg_ctl" -D "$dir" status > /dev/null 2>&1; then
  pg "$bin/pg_ctl" -D "$dir" -w -l "$dir/log" -o "-c listen_addresses=127.0.0.1 -p $port -k $dir" start > /dev/null
fi
export PGPASSWORD=orca
if ! psql -h 127.0.0.1 -p "$port" -U orca -d postgres -Atc "select 1 from pg_database where datname='orca'" | grep -q 1; then
  psql -q -h 127.0.0.1 -p "$port" -U orca -d postgres -c "create database orca"
  psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -p "$port" -U orca -d orca -f "$here/schema.sql"
fi
echo "ORCA database stand-in: 127.0.0.1:$port, database orca, user orca, password orca"
