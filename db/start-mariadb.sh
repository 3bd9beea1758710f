#!/usr/bin/env bash
# Starts a local MariaDB on 127.0.0.1:3306, unless it is running already, and loads db/sensors.sql
# (database sensors, user mfguser). Its files stay in $MARIADB_DIR (default /tmp/calibrationsuite-mariadb).
set -euo pipefail
cd "$(dirname "$0")"
dir=${MARIADB_DIR:-/tmp/calibrationsuite-mariadb}
ping() { mariadb-admin --socket="$dir/sock" -uroot ping >/dev/null 2>&1; }
if ! ping; then
  if [ ! -d "$dir/data/mysql" ]; then
    mkdir -p "$dir"
    mariadb-install-db --user=root --datadir="$dir/data" >"$dir/install.log" 2>&1
  fi
  # lower_case_table_names=1: the SQL names one table both calProfileNames and calprofilenames.
  # NO_NULL_COLLATION_IDS: MySql.Data 6.9 cannot read MariaDB 10.11's character sets without it.
  setsid mariadbd --user=root --datadir="$dir/data" --socket="$dir/sock" --bind-address=127.0.0.1 --port=3306 \
    --lower-case-table-names=1 --old-mode=NO_NULL_COLLATION_IDS </dev/null >"$dir/server.log" 2>&1 &
  for _ in $(seq 60); do ping && break; sleep 1; done
fi
mariadb --socket="$dir/sock" -uroot <sensors.sql
