#!/usr/bin/env bash
# Installs what the program needs from Debian's packages, starts MariaDB and PostgreSQL on loopback,
# creates the sample database "aqtsample" and user "aqt" (password "aqt") in each, registers the ODBC
# data sources "AQTMariaDB" and "AQTPostgres", and starts Xvfb on display :99.
set -e
pkgs="mono-complete libsdl2-2.0-0 xvfb mariadb-server postgresql unixodbc odbc-mariadb odbc-postgresql xdotool imagemagick"
missing=""
for p in $pkgs; do dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"; done
if [ -n "$missing" ]; then
  apt-get update -q >/dev/null
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q $missing >/dev/null
fi

# MariaDB
if ! mysqladmin ping >/dev/null 2>&1; then
  mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
  (mysqld_safe --bind-address=127.0.0.1 >/dev/null 2>&1 &)
  for i in $(seq 1 60); do mysqladmin ping >/dev/null 2>&1 && break; sleep 1; done
fi
mysql -u root <<'SQL'
CREATE DATABASE IF NOT EXISTS aqtsample;
CREATE USER IF NOT EXISTS 'aqt'@'localhost' IDENTIFIED BY 'aqt';
CREATE USER IF NOT EXISTS 'aqt'@'127.0.0.1' IDENTIFIED BY 'aqt';
GRANT ALL ON aqtsample.* TO 'aqt'@'localhost';
GRANT ALL ON aqtsample.* TO 'aqt'@'127.0.0.1';
FLUSH PRIVILEGES;
SQL

# PostgreSQL
ver=$(ls /usr/lib/postgresql | sort -n | tail -1)
pg_lsclusters -h | grep -q "^$ver main" || pg_createcluster "$ver" main >/dev/null
pg_ctlcluster "$ver" main start 2>/dev/null || true
for i in $(seq 1 60); do su postgres -c "psql -qAtc 'select 1'" >/dev/null 2>&1 && break; sleep 1; done
su postgres -c "psql -qAtc \"select 1 from pg_roles where rolname='aqt'\"" | grep -q 1 ||
  su postgres -c "psql -qc \"create user aqt password 'aqt'\""
su postgres -c "psql -qAtc \"select 1 from pg_database where datname='aqtsample'\"" | grep -q 1 ||
  su postgres -c "createdb -O aqt aqtsample"

# ODBC data sources
cat > /etc/odbc.ini <<'INI'
[AQTMariaDB]
Description = AQT sample database on MariaDB
Driver      = MariaDB Unicode
Server      = 127.0.0.1
Port        = 3306
Database    = aqtsample

[AQTPostgres]
Description = AQT sample database on PostgreSQL
Driver      = PostgreSQL Unicode
Servername  = 127.0.0.1
Port        = 5432
Database    = aqtsample
INI

# X display
if ! xdpyinfo -display :99 >/dev/null 2>&1 && ! pgrep -f "Xvfb :99" >/dev/null; then
  (Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 &)
  sleep 1
fi
