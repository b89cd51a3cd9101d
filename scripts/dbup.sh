#!/usr/bin/env bash
# Brings up Debian's local PostgreSQL cluster when it is down, and creates the database named
# by $1 (default h2162kc; owner h2162kc) with src/db/H2162KC.sql when it is missing.
set -e
db=${1:-h2162kc}
top=$(cd "$(dirname "$0")/.." && pwd)
read -r ver cluster _ < <(pg_lsclusters -h | head -n 1)
pg_ctlcluster "$ver" "$cluster" status >/dev/null 2>&1 || pg_ctlcluster "$ver" "$cluster" start
as_postgres() { runuser -u postgres -- "$@"; }
as_postgres psql -tAc "SELECT 1 FROM pg_roles WHERE rolname = 'h2162kc'" | grep -q 1 \
  || as_postgres psql -qc "CREATE ROLE h2162kc LOGIN PASSWORD 'h2162kc'"
if ! as_postgres psql -tAc "SELECT 1 FROM pg_database WHERE datname = '$db'" | grep -q 1; then
  as_postgres createdb -O h2162kc "$db"
  PGPASSWORD=h2162kc psql -q -h 127.0.0.1 -U h2162kc -d "$db" -v ON_ERROR_STOP=1 -f "$top/src/db/H2162KC.sql"
fi
