#!/usr/bin/env bash
# Starts the stand-in for the school's database: PostgreSQL on 127.0.0.1 (port 55432, database
# escolar, its own data folder), then loads escolar.sql, which drops and recreates everything.
set -euo pipefail
aqui=$(cd "$(dirname "$0")" && pwd)
bin=${PG_BIN:-/usr/lib/postgresql/15/bin}
datos=${ESCOLAR_PGDATA:-/tmp/escolar-pgdata}
puerto=${ESCOLAR_PGPORT:-55432}

# initdb refuses root: as root, the server runs as the postgres user.
como() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }

if [ ! -s "$datos/PG_VERSION" ]; then
  mkdir -p "$datos"
  [ "$(id -u)" = 0 ] && chown postgres "$datos"
  como "$bin/initdb" -D "$datos" -U postgres -A trust >/dev/null
fi
# A server killed with its session leaves postmaster.pid behind, and its number may by then
# belong to another process: whether the port answers is what tells.
if ! pg_isready -q -h 127.0.0.1 -p "$puerto"; then
  rm -f "$datos/postmaster.pid" "$datos"/.s.PGSQL.*.lock
  como "$bin/pg_ctl" -D "$datos" -l "$datos/server.log" -w \
    -o "-p $puerto -k $datos -c listen_addresses=127.0.0.1" start >/dev/null
fi

export PGHOST=127.0.0.1 PGPORT=$puerto PGUSER=postgres PGOPTIONS='-c client_min_messages=warning'
psql -d postgres -tAc "SELECT 1 FROM pg_database WHERE datname = 'escolar'" | grep -q 1 || createdb escolar
psql -d escolar -q -v ON_ERROR_STOP=1 -f "$aqui/escolar.sql"
echo "escolar: Host=127.0.0.1;Port=$puerto;Database=escolar;Username=postgres"
