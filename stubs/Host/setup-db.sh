#!/bin/bash
# Stands in for the host's database server: MariaDB with the demo data, reached through unixODBC.
set -e
cd "$(dirname "$0")"
service mariadb start
printf "[MySQL ODBC 3.51 Driver]\nDriver=libmaodbc.so\n" | odbcinst -i -d -r >/dev/null
mysql -e "CREATE DATABASE IF NOT EXISTS timetracking;
CREATE USER IF NOT EXISTS 'tt'@'127.0.0.1' IDENTIFIED BY 'tt';
CREATE USER IF NOT EXISTS 'tt'@'localhost' IDENTIFIED BY 'tt';
GRANT ALL ON timetracking.* TO 'tt'@'127.0.0.1';
GRANT ALL ON timetracking.* TO 'tt'@'localhost';"
mysql timetracking < schema.sql
mysql timetracking < demo.sql
