#!/bin/sh
# Stand-in for the Oracle server: starts, when none is running, a throwaway PostgreSQL on
# localhost:5433 (data in $PGSTANDIN_DATA) and creates the ini's database with the program's schema.
set -e
ROOT=$(cd "$(dirname "$0")/.." && pwd)
BIN=$(ls -d /usr/lib/postgresql/*/bin | tail -1)
DATA=${PGSTANDIN_DATA:-/tmp/h0909yk-pg}
ORA=$(grep -ao 'User Id=[^<]*' "$ROOT/src/INI/初期設定.xml")
USR=$(echo "$ORA" | sed 's/.*User Id=\([^;]*\).*/\1/')
PWD_=$(echo "$ORA" | sed 's/.*Password=\([^;]*\).*/\1/')
DB=$(echo "$ORA" | sed 's/.*\///')
if ! "$BIN/pg_isready" -q -h localhost -p 5433; then
  if [ ! -f "$DATA/PG_VERSION" ]; then
    mkdir -p "$DATA" && chown postgres "$DATA"
    runuser -u postgres -- "$BIN/initdb" -D "$DATA" -A trust -E UTF8 >/dev/null
  fi
  runuser -u postgres -- "$BIN/pg_ctl" -D "$DATA" -l "$DATA/log" -w -o "-p 5433 -k /tmp -c listen_addresses=localhost" start >/dev/null
fi
P="psql -h localhost -p 5433 -U postgres -v ON_ERROR_STOP=1 -q -tA"
[ -n "$($P -c "SELECT 1 FROM pg_roles WHERE rolname='$USR'")" ] || $P -c "CREATE ROLE $USR LOGIN PASSWORD '$PWD_'"
if [ -z "$($P -c "SELECT 1 FROM pg_database WHERE datname='$DB'")" ]; then
  $P -c "CREATE DATABASE $DB OWNER $USR"
  PGPASSWORD=$PWD_ $P -U "$USR" -d "$DB" -c "CREATE VIEW DUAL AS SELECT LOCALTIMESTAMP AS SYSDATE" -f "$ROOT/src/SQL/H0909YK.sql"
fi
