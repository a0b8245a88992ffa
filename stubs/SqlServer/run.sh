#!/bin/bash
# Starts the SQL Server stand-in (a TDS front end to MariaDB, used only because SQL Server can't be had here).
# Usage: run.sh [port]   (default 1433). Log: /tmp/sqlserver-standin-PORT.log. Safe to call twice.
# MariaDB login used by the stand-in: user sqlstandin, password sqlstandin, over /run/mysqld/mysqld.sock.
set -u
PORT="${1:-1433}"
DIR="$(cd "$(dirname "$0")" && pwd)"
LOG="/tmp/sqlserver-standin-$PORT.log"
answers() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }

# 1. MariaDB
if ! mariadb-admin ping >/dev/null 2>&1; then
  mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
  [ -d /var/lib/mysql/mysql ] || mariadb-install-db --user=mysql >/tmp/mariadb-install.log 2>&1
  nohup mysqld_safe --user=mysql >/tmp/mariadb.log 2>&1 &
  for i in $(seq 60); do mariadb-admin ping >/dev/null 2>&1 && break; sleep 0.5; done
  mariadb-admin ping >/dev/null 2>&1 || { echo "MariaDB did not start (see /tmp/mariadb.log)" >&2; exit 1; }
fi

# 2. The stand-in's MariaDB login
mariadb -e "CREATE USER IF NOT EXISTS 'sqlstandin'@'localhost' IDENTIFIED BY 'sqlstandin';
  GRANT ALL PRIVILEGES ON *.* TO 'sqlstandin'@'localhost' WITH GRANT OPTION;" || exit 1

# 3. Build and start
answers "$PORT" && exit 0
dotnet build "$DIR/SqlServer.vbproj" -c Release -v q -nologo >/tmp/sqlserver-standin-build.log 2>&1 \
  || { cat /tmp/sqlserver-standin-build.log >&2; exit 1; }
nohup dotnet "$DIR/bin/Release/net10.0/SqlServer.dll" "$PORT" >"$LOG" 2>&1 &

# 4. Wait for the port
for i in $(seq 60); do answers "$PORT" && exit 0; sleep 0.5; done
echo "stand-in did not answer on port $PORT (see $LOG)" >&2
exit 1
