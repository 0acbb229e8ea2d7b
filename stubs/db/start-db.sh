#!/usr/bin/env bash
# Starts MariaDB on loopback as the add-ins' database needs it (it stands in for the host's SQL
# Server), then creates the database "rs" with stubs/db/schema.sql and sample.sql when it is not
# there yet. `start-db.sh --reload` drops and loads it again. Safe to run when the server already runs.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
cnf=/etc/mysql/mariadb.conf.d/90-rs.cnf
want="[mysqld]
bind-address=127.0.0.1
lower_case_table_names=1
sql_mode=IGNORE_SPACE,NO_BACKSLASH_ESCAPES,NO_ENGINE_SUBSTITUTION
character-set-server=utf8mb4
collation-server=utf8mb4_general_ci"
if [ "$(cat "$cnf" 2>/dev/null)" != "$want" ]; then
  echo "$want" > "$cnf"
  mariadb-admin ping >/dev/null 2>&1 && { service mariadb stop >/dev/null 2>&1 || mariadb-admin shutdown; }
fi
if ! mariadb-admin ping >/dev/null 2>&1; then
  service mariadb start >/dev/null 2>&1 || (mysqld_safe >/dev/null 2>&1 &)
  for _ in $(seq 60); do mariadb-admin ping >/dev/null 2>&1 && break; sleep 1; done
fi
mariadb -e "CREATE USER IF NOT EXISTS 'rs'@'localhost' IDENTIFIED BY 'rs';
  CREATE USER IF NOT EXISTS 'rs'@'127.0.0.1' IDENTIFIED BY 'rs';
  GRANT ALL ON *.* TO 'rs'@'localhost'; GRANT ALL ON *.* TO 'rs'@'127.0.0.1';"
if [ "${1:-}" = "--reload" ] || ! mariadb -e "USE rs" 2>/dev/null; then
  mariadb -e "DROP DATABASE IF EXISTS rs; CREATE DATABASE rs"
  mariadb rs < "$here/schema.sql"
  mariadb rs < "$here/sample.sql"
  echo "database rs loaded"
fi
