#!/usr/bin/env bash
# Stand-in for the SQL Server that BAGMED2TAB writes to: MariaDB in sql_mode MSSQL (T-SQL's
# [brackets]) plus STRICT_ALL_TABLES (an over-long value fails, as on SQL Server), reached
# through ODBC. Starts MariaDB when it is not running and creates database dbo with the user of
# BAGMED2TAB.par's sqlconn, T_MedicamentList and uf_NEWID. Installs nothing.
set -euo pipefail
sql=$(dirname "$0")/../../001_BAGMED2TAB/src/T_MedicamentList.sql
mariadb-admin ping >/dev/null 2>&1 || service mariadb start
mariadb -e "SET GLOBAL sql_mode = 'MSSQL,STRICT_ALL_TABLES';
	CREATE DATABASE IF NOT EXISTS dbo;
	CREATE USER IF NOT EXISTS 'bagmed'@'localhost' IDENTIFIED BY 'bagmed';
	GRANT ALL ON dbo.* TO 'bagmed'@'localhost';"
if [ -z "$(mariadb -N dbo -e "SHOW TABLES LIKE 'T_MedicamentList'")" ]; then
	mariadb --init-command="SET sql_mode = 'MSSQL,STRICT_ALL_TABLES'" dbo < "$sql"
fi
# The next free TID.
mariadb dbo -e "CREATE OR REPLACE FUNCTION uf_NEWID() RETURNS int READS SQL DATA
	RETURN (SELECT COALESCE(MAX(TID), 0) + 1 FROM T_MedicamentList)"
