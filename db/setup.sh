#!/usr/bin/env bash
# Starts MariaDB on 127.0.0.1:3306 (if it is not up), makes the database "pics" with the user "terminal"
# that the programs' Setting.ini and the database client use, and loads the schema into it anew.
set -e
here=$(cd "$(dirname "$0")" && pwd)
if ! mariadb-admin ping >/dev/null 2>&1; then
  mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld 2>/dev/null || true
  [ -d /var/lib/mysql/mysql ] || mariadb-install-db --user=mysql >/dev/null
  (mariadbd-safe --user=mysql --bind-address=127.0.0.1 --port=3306 >/dev/null 2>&1 &)
  for i in $(seq 60); do mariadb-admin ping >/dev/null 2>&1 && break; sleep 1; done
fi
mariadb -e "DROP DATABASE IF EXISTS pics; CREATE DATABASE pics;
  CREATE USER IF NOT EXISTS 'terminal'@'localhost'; CREATE USER IF NOT EXISTS 'terminal'@'127.0.0.1';
  GRANT ALL ON pics.* TO 'terminal'@'localhost'; GRANT ALL ON pics.* TO 'terminal'@'127.0.0.1';"
mariadb pics < "$here/schema.sql"
