#!/usr/bin/env bash
# Runs a command with the stand-ins of this folder (see README.md):
# - SQL Server: a MariaDB server on a socket in stubs/.mariadb (started here when it is not running),
#   database DMC loaded from db/schema.sql, its login from drive_c/SvDMC/StartLogin.ini, and the ODBC
#   data source "DMC For SQLServer" (MariaDB Connector/ODBC) in an odbc.ini named by ODBCINI;
# - KERNEL32.DLL: kernel32/kernel32.c, built here and preloaded with LD_PRELOAD;
# - the C: drive: drive_c, named by SHOPCHANGE_DRIVE_C.
# Usage: stubs/run.sh COMMAND [ARGS...]
set -eu
here=$(cd "$(dirname "$0")" && pwd)
data="$here/.mariadb"
sock="$data/mysqld.sock"

lib="$data/libkernel32.so"
mkdir -p "$data"
[ "$lib" -nt "$here/kernel32/kernel32.c" ] || gcc -shared -fPIC -O2 -o "$lib" "$here/kernel32/kernel32.c"

if ! mariadb-admin --no-defaults --socket="$sock" -uroot ping >/dev/null 2>&1; then
  fresh=0
  if [ ! -d "$data/db/mysql" ]; then
    mariadb-install-db --no-defaults --datadir="$data/db" --user="$(id -un)" >"$data/install.log" 2>&1
    fresh=1
  fi
  mariadbd --no-defaults --datadir="$data/db" --socket="$sock" --skip-networking \
    --user="$(id -un)" --character-set-server=utf8mb4 --collation-server=utf8mb4_general_ci \
    --log-error="$data/error.log" --pid-file="$data/mysqld.pid" >/dev/null 2>&1 &
  for _ in $(seq 60); do
    mariadb-admin --no-defaults --socket="$sock" -uroot ping >/dev/null 2>&1 && break
    sleep 1
  done
  if [ "$fresh" = 1 ]; then
    login=$(sed -n 's/^LOGIN=//p' "$here/drive_c/SvDMC/StartLogin.ini" | tr -d '\r')
    mariadb --no-defaults --socket="$sock" -uroot <<SQL
CREATE DATABASE DMC CHARACTER SET utf8mb4;
CREATE USER '$login'@'localhost' IDENTIFIED BY '${login}0123';
GRANT ALL PRIVILEGES ON DMC.* TO '$login'@'localhost';
SQL
    mariadb --no-defaults --socket="$sock" -uroot DMC <"$here/db/schema.sql"
    # As on SQL Server, a login without a name or password is refused: root gets a password nobody knows.
    mariadb --no-defaults --socket="$sock" -uroot -e "ALTER USER root@localhost IDENTIFIED BY '$(od -An -N16 -tx1 /dev/urandom | tr -d ' \n')'"
  fi
fi

cat >"$data/odbc.ini" <<INI
[DMC For SQLServer]
Driver=MariaDB Unicode
Socket=$sock
Database=DMC
Charset=utf8mb4
INI

export ODBCINI="$data/odbc.ini"
export LD_PRELOAD="$lib${LD_PRELOAD:+:$LD_PRELOAD}"
export SHOPCHANGE_DRIVE_C="$here/drive_c"
exec "$@"
