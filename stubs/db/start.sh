#!/usr/bin/env bash
# Database stand-in: the program talks to Oracle; here a private PostgreSQL 15 cluster on 127.0.0.1 stands in
# for it (Npgsql takes the Oracle client's place). Starts the cluster if it is not running and, on first start,
# loads the schema (src/DB), the Oracle compatibility bits and the sample rows. Idempotent.
set -e
here=$(cd "$(dirname "$0")" && pwd)
PGBIN=/usr/lib/postgresql/15/bin
PORT=${SK3005_PGPORT:-55432}
DATA=${SK3005_PGDATA:-/tmp/sk3005_pgdata}
PSQL="psql -h 127.0.0.1 -p $PORT -U postgres -q -v ON_ERROR_STOP=1"
if ! $PGBIN/pg_isready -h 127.0.0.1 -p $PORT -q; then
  if [ ! -s "$DATA/PG_VERSION" ]; then
    mkdir -p "$DATA" && chown postgres "$DATA"
    su postgres -c "$PGBIN/initdb -D $DATA -A trust -U postgres -E UTF8 --locale=C.UTF-8" >/dev/null
  fi
  su postgres -c "$PGBIN/pg_ctl -D $DATA -l $DATA/server.log -w start -o '-p $PORT -k /tmp -c listen_addresses=127.0.0.1'" >/dev/null
fi
if [ -z "$($PSQL -At -c "SELECT 1 FROM pg_database WHERE datname = 'sk3005'" postgres)" ]; then
  $PSQL -c "CREATE DATABASE sk3005" postgres
  cat "$here/../../src/DB/schema.sql" "$here/oracle_compat.sql" "$here/sample.sql" | $PSQL sk3005
fi
