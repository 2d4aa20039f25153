#!/bin/bash
# Stand-in for the database server (Oracle), which cannot be had here: a PostgreSQL 15 cluster
# in <repo>/run/pgdata, listening on 127.0.0.1 at the port named in src/INI/初期設定.xml
# (Xmlオラクル "...;Data Source=localhost:PORT/payables"), with role and database payables,
# the schema, the message master and the sample data.
# Usage: stubs/dbserver/start-db.sh [--reset]
#   Does nothing when a server already answers on the port; --reset drops and recreates the
#   database payables and loads everything again.
set -e
ROOT=$(cd "$(dirname "$0")/../.." && pwd)
BIN=/usr/lib/postgresql/15/bin
DATA=$ROOT/run/pgdata
INI=$ROOT/src/INI/初期設定.xml

PORT=55432
if [ -f "$INI" ]; then
    P=$(sed -n 's/.*<Xmlオラクル>.*Data Source=[^:<;]*:\([0-9][0-9]*\).*/\1/p' "$INI" | head -n 1)
    [ -n "$P" ] && PORT=$P
fi

# initdb と pg_ctl は root では動かないので postgres ユーザーで
as_pg() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }
# payables として TCP で
pq() { PGPASSWORD=payables PGOPTIONS="-c client_min_messages=warning" psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -p "$PORT" -U payables "$@"; }

load() {
    pq -d postgres -c "DROP DATABASE IF EXISTS payables WITH (FORCE)" -c "CREATE DATABASE payables"
    cat "$ROOT/src/db/schema.sql" "$ROOT/src/db/messages.sql" "$ROOT/tests/data/sample.sql" | pq -d payables
}

if ! $BIN/pg_isready -q -h 127.0.0.1 -p "$PORT"; then
    mkdir -p "$DATA"
    [ "$(id -u)" = 0 ] && chown postgres: "$DATA" && chmod 700 "$DATA"
    if [ ! -f "$DATA/PG_VERSION" ]; then
        as_pg $BIN/initdb -D "$DATA" -U postgres -E UTF8 --locale=C \
            --auth-local=trust --auth-host=scram-sha-256 >/dev/null
    fi
    as_pg $BIN/pg_ctl -D "$DATA" -l "$DATA/server.log" -w \
        -o "-c listen_addresses=127.0.0.1 -p $PORT -k $DATA" start >/dev/null
    as_pg psql -q -h "$DATA" -p "$PORT" -U postgres -d postgres -tAc \
        "SELECT 1 FROM pg_roles WHERE rolname = 'payables'" | grep -q 1 ||
        as_pg psql -q -h "$DATA" -p "$PORT" -U postgres -d postgres -c \
            "CREATE ROLE payables LOGIN CREATEDB PASSWORD 'payables'"
fi

if [ "$1" = "--reset" ] || ! pq -d payables -c "SELECT 1" >/dev/null 2>&1; then
    load
fi
echo "database payables on 127.0.0.1:$PORT"
