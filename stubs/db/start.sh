#!/bin/sh
# Stand-in for the suite's Oracle server: initialises a PostgreSQL 15 cluster in a folder of
# its own, starts it on 127.0.0.1 and the port of INI/初期設定.xml's Xmlオラクル entry, and
# creates the database mt2222 from schema.sql and sample.sql (first start only).
#   stubs/db/start.sh          start (or leave running)
#   stubs/db/start.sh stop     stop
set -e
here=$(cd "$(dirname "$0")" && pwd)
PGBIN=${PGBIN:-/usr/lib/postgresql/15/bin}
PGDATA=${MT2222_PGDATA:-/tmp/mt2222-pgdata}
PORT=${MT2222_PGPORT:-54329}
as_pg() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }

if [ "$1" = stop ]; then
    as_pg "$PGBIN/pg_ctl" -D "$PGDATA" -m fast stop || true
    exit 0
fi
if [ ! -f "$PGDATA/PG_VERSION" ]; then
    mkdir -p "$PGDATA"
    [ "$(id -u)" = 0 ] && chown postgres "$PGDATA"
    as_pg "$PGBIN/initdb" -D "$PGDATA" -U postgres --auth=trust -E UTF8 --locale=C >/dev/null
fi
if ! as_pg "$PGBIN/pg_ctl" -D "$PGDATA" status >/dev/null 2>&1; then
    as_pg "$PGBIN/pg_ctl" -D "$PGDATA" -l "$PGDATA/server.log" -w \
        -o "-c listen_addresses=127.0.0.1 -c port=$PORT -c unix_socket_directories=$PGDATA" start
fi
if ! "$PGBIN/psql" -h 127.0.0.1 -p "$PORT" -U postgres -Atc "SELECT 1 FROM pg_database WHERE datname = 'mt2222'" postgres | grep -q 1; then
    "$PGBIN/psql" -h 127.0.0.1 -p "$PORT" -U postgres -qc "CREATE DATABASE mt2222" postgres
    "$PGBIN/psql" -h 127.0.0.1 -p "$PORT" -U postgres -q -v ON_ERROR_STOP=1 -f "$here/schema.sql" mt2222
    [ -f "$here/sample.sql" ] && "$PGBIN/psql" -h 127.0.0.1 -p "$PORT" -U postgres -q -v ON_ERROR_STOP=1 -f "$here/sample.sql" mt2222
fi
echo "database stand-in: 127.0.0.1:$PORT/mt2222"
