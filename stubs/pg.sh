#!/usr/bin/env bash
# Stand-in for the Oracle server: starts PostgreSQL on this machine (port 5439, as the postgres
# user), creates the role and database "mate" and loads src/schema.sql and the sample masters
# once. Safe to run again: a running server and a loaded database are left as they are.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
PGBIN=${PGBIN:-$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)}
PGDATA=${PGDATA:-/var/tmp/csvimport-pg}
PGPORT=${PGPORT:-5439}
as_pg() { runuser -u postgres -- "$@"; }

if [ ! -s "$PGDATA/PG_VERSION" ]; then
  mkdir -p "$PGDATA" && chown postgres "$PGDATA"
  as_pg "$PGBIN/initdb" -D "$PGDATA" -E UTF8 --locale=C -A trust >/dev/null
fi
if ! as_pg "$PGBIN/pg_isready" -q -h /tmp -p "$PGPORT"; then
  # A server killed with an earlier session can stay a zombie, which pg_ctl and the server take
  # for a running one: its pid file and socket lock are stale once it is gone or a zombie.
  pid=$(head -1 "$PGDATA/postmaster.pid" 2>/dev/null || true)
  if [ -n "$pid" ] && ! ps -o stat= -p "$pid" | grep -qv Z; then
    rm -f "$PGDATA/postmaster.pid" "/tmp/.s.PGSQL.$PGPORT.lock"
  fi
  as_pg "$PGBIN/pg_ctl" -D "$PGDATA" -l "$PGDATA/server.log" -w \
    -o "-p $PGPORT -k /tmp -c listen_addresses=localhost" start >/dev/null
fi
psql_pg() { as_pg psql -h /tmp -p "$PGPORT" -v ON_ERROR_STOP=1 -q "$@"; }
if [ -z "$(psql_pg -d postgres -tAc "SELECT 1 FROM pg_database WHERE datname = 'mate'")" ]; then
  psql_pg -d postgres -c "CREATE ROLE mate LOGIN PASSWORD 'mate'" 2>/dev/null || true
  psql_pg -d postgres -c "CREATE DATABASE mate OWNER mate"
  PGPASSWORD=mate psql -h localhost -p "$PGPORT" -U mate -d mate -v ON_ERROR_STOP=1 -q \
    -f "$here/../src/schema.sql" -f "$here/sample_masters.sql"
fi
echo "PostgreSQL ready on localhost:$PGPORT, database mate"
