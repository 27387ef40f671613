#!/usr/bin/env bash
# Starts the private MariaDB (the SQL Server stand-in's database) on 127.0.0.1:${DB_PORT:-3307}
# with its data in ${DB_DIR:-.db} and creates the database `dbo` from the schema if it is new.
# `db.sh fresh` recreates it. The tests use their own server (DB_DIR=.db/test DB_PORT=3317).
set -euo pipefail
cd "$(dirname "$0")/.."
root=$PWD
dir=$root/${DB_DIR:-.db}; data=$dir/data; sock=$dir/mysql.sock; port=${DB_PORT:-3307}
schema=$root/004_SysazoIncentiveWebSite/src/App_Data/schema.sql
sql() { mariadb --socket="$sock" -uroot "$@"; }
if [ ! -d "$data/mysql" ]; then
  mkdir -p "$data"
  mariadb-install-db --datadir="$data" --auth-root-authentication-method=normal >/dev/null
fi
if ! sql -e "select 1" >/dev/null 2>&1; then
  (mariadbd --datadir="$data" --socket="$sock" --port="$port" --bind-address=127.0.0.1 --user=root \
     --pid-file="$dir/mariadb.pid" --log-error="$dir/error.log" --sql-mode=MSSQL \
     --innodb-ft-min-token-size=1 --innodb-ft-enable-stopword=OFF >/dev/null 2>&1 3>&- &)
  for i in $(seq 1 60); do sql -e "select 1" >/dev/null 2>&1 && break; sleep 0.5; done
fi
if [ "${1:-}" = fresh ]; then sql -e "DROP DATABASE IF EXISTS dbo"; fi
if ! sql -e "use dbo" >/dev/null 2>&1 && [ -f "$schema" ]; then
  sql -e "CREATE DATABASE dbo CHARACTER SET utf8mb4"
  sql dbo < "$schema"
fi
