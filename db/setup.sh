#!/usr/bin/env bash
# Starts MariaDB on 127.0.0.1 (when it is not running), creates the database and its user, and
# loads db/schema.sql and db/demo.sql.
set -euo pipefail
cd "$(dirname "$0")"
DB=${DB:-modcompras}
if ! mysqladmin ping -uroot --silent 2>/dev/null; then
  mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
  [ -d /var/lib/mysql/mysql ] || mariadb-install-db --user=mysql >/dev/null
  (mysqld_safe --bind-address=127.0.0.1 >/dev/null 2>&1 &)
  for i in $(seq 60); do mysqladmin ping -uroot --silent 2>/dev/null && break; sleep 1; done
fi
mysql -uroot <<SQL
DROP DATABASE IF EXISTS \`$DB\`;
CREATE DATABASE \`$DB\` CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'modcompras'@'localhost' IDENTIFIED BY 'modcompras';
CREATE USER IF NOT EXISTS 'modcompras'@'127.0.0.1' IDENTIFIED BY 'modcompras';
GRANT ALL ON *.* TO 'modcompras'@'localhost';
GRANT ALL ON *.* TO 'modcompras'@'127.0.0.1';
SQL
mysql -uroot "$DB" < schema.sql
mysql -uroot "$DB" < demo.sql
