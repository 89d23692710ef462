#!/bin/bash
# Stand-in for the clinic's ORCA database server: a PostgreSQL 15 server on 127.0.0.1 that holds
# orca_db.sql (database orca, user orca, password orca). Runs PostgreSQL as the user postgres.
#   orca_db.sh [start|stop]   (ORCA_DB_PORT, default 15432; ORCA_DB_DIR, default /tmp/orca_db)
set -e
PGBIN=/usr/lib/postgresql/15/bin
PORT=${ORCA_DB_PORT:-15432}
DIR=${ORCA_DB_DIR:-/tmp/orca_db}
SQL=$(cd "$(dirname "$0")" && pwd)/orca_db.sql
as_pg() { runuser -u postgres -- "$@"; }

if [ "$1" = stop ]; then
    as_pg $PGBIN/pg_ctl -D "$DIR" -m fast stop
    exit 0
fi
if [ ! -f "$DIR/PG_VERSION" ]; then
    mkdir -p "$DIR" && chown postgres "$DIR"
    as_pg $PGBIN/initdb -D "$DIR" -U postgres --auth-local=trust --auth-host=scram-sha-256 -E UTF8 --locale=C.UTF-8 >/dev/null
    NEW=1
fi
as_pg $PGBIN/pg_ctl -D "$DIR" status >/dev/null 2>&1 || \
    as_pg $PGBIN/pg_ctl -D "$DIR" -l "$DIR/server.log" -w \
        -o "-c listen_addresses=127.0.0.1 -p $PORT -k /tmp" start >/dev/null
if [ -n "$NEW" ]; then
    as_pg psql -h /tmp -p $PORT -q -c "CREATE ROLE orca LOGIN PASSWORD 'orca'" -c "CREATE DATABASE orca OWNER orca"
    cat "$SQL" | as_pg psql -h /tmp -p $PORT -U orca -d orca -q -v ON_ERROR_STOP=1
fi
echo "ORCA stand-in on 127.0.0.1:$PORT (database orca, user orca, password orca)"
