#!/usr/bin/env bash
# Installs PostgreSQL when missing, starts it, makes the role and database named in
# src/INI/初期設定.xml (Xmlオラクル) and loads db/schema.sql.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
if ! ls /usr/lib/postgresql/*/bin/postgres >/dev/null 2>&1; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq postgresql >/dev/null
fi
ver=$(ls /usr/lib/postgresql | sort -n | tail -1)
pg_lsclusters -h | grep -q "^$ver main" || pg_createcluster "$ver" main >/dev/null
pg_ctlcluster "$ver" main start 2>/dev/null || true
conn=$(iconv -f SHIFT_JIS -t UTF-8 "$here/../src/INI/初期設定.xml" | sed -n 's:.*<Xmlオラクル>\(.*\)</Xmlオラクル>.*:\1:p')
get() { echo "$conn" | tr ';' '\n' | sed -n "s/^$1=//Ip"; }
db=$(get Database); user=$(get Username); pass=$(get Password)
as_pg() { su postgres -c "psql -v ON_ERROR_STOP=1 -qAt $*"; }
[ "$(as_pg "-c \"SELECT 1 FROM pg_roles WHERE rolname='$user'\"")" = 1 ] ||
  as_pg "-c \"CREATE ROLE $user LOGIN PASSWORD '$pass'\""
[ "$(as_pg "-c \"SELECT 1 FROM pg_database WHERE datname='$db'\"")" = 1 ] ||
  as_pg "-c \"CREATE DATABASE $db OWNER $user\""
PGPASSWORD=$pass psql -h localhost -U "$user" -d "$db" -v ON_ERROR_STOP=1 -q -f "$here/schema.sql"
echo "database $db ready"
