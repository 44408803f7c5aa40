#!/usr/bin/env bash
# Stand-in for the company's Oracle server: starts Debian's PostgreSQL on 127.0.0.1,
# creates the role and database that src/INI/初期設定.xml names, and loads src/sql/BK0713F.sql.
# Running it again leaves a working database with its data.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
root=$(cd "$here/../.." && pwd)
DB_USER=${DB_USER:-bk0713f}
DB_PASS=${DB_PASS:-bk0713f}
DB_NAME=${DB_NAME:-bk0713f}

ver=$(ls /usr/lib/postgresql | sort -V | tail -n 1)
cluster_conf=/etc/postgresql/$ver/main/postgresql.conf
if [ ! -f "$cluster_conf" ]; then
  pg_createcluster "$ver" main >/dev/null
fi
if ! pg_lsclusters -h | awk '$1=="'"$ver"'" && $2=="main" {print $4}' | grep -q online; then
  pg_ctlcluster "$ver" main start
fi
for i in $(seq 1 30); do
  su postgres -c "psql -h 127.0.0.1 -tAc 'SELECT 1'" >/dev/null 2>&1 && break
  su postgres -c "psql -tAc 'SELECT 1'" >/dev/null 2>&1 && break
  sleep 1
done

psql_admin() { su postgres -c "psql -v ON_ERROR_STOP=1 -qtA $*"; }
if [ "$(psql_admin "-c \"SELECT 1 FROM pg_roles WHERE rolname='$DB_USER'\"")" != "1" ]; then
  psql_admin "-c \"CREATE ROLE $DB_USER LOGIN PASSWORD '$DB_PASS'\""
fi
if [ "$(psql_admin "-c \"SELECT 1 FROM pg_database WHERE datname='$DB_NAME'\"")" != "1" ]; then
  psql_admin "-c \"CREATE DATABASE $DB_NAME OWNER $DB_USER ENCODING 'UTF8' TEMPLATE template0\""
fi
PGPASSWORD=$DB_PASS psql -h 127.0.0.1 -U "$DB_USER" -d "$DB_NAME" -v ON_ERROR_STOP=1 -q -f "$root/src/sql/BK0713F.sql"
echo "database $DB_NAME ready on 127.0.0.1"
