#!/usr/bin/env bash
# Installs what the build and the database need where it is missing, starts MariaDB on this
# machine with lower_case_table_names=1 and makes the database "inventory" anew from src/schema.sql,
# with its user inventory (password inventory).
set -euo pipefail
cd "$(dirname "$0")"
missing=""
for package in mono-devel libmono-system-web4.0-cil mariadb-server unixodbc odbc-mariadb; do
  dpkg -s "$package" >/dev/null 2>&1 || missing="$missing $package"
done
if [ -n "$missing" ]; then
  apt-get update -q
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q $missing
fi
# The given SQL mixes the case of table names (Vendors and vendors), so names are kept in lower case.
printf '[mysqld]\nlower_case_table_names=1\n' > /etc/mysql/mariadb.conf.d/99-inventoryreport.cnf
if [ "$(mariadb -N -e 'select @@lower_case_table_names' 2>/dev/null)" != 1 ]; then
  service mariadb restart
fi
mariadb -e "drop database if exists inventory; create database inventory character set utf8mb4;
  create user if not exists inventory@localhost identified by 'inventory'; grant all on inventory.* to inventory@localhost"
mariadb inventory < src/schema.sql
