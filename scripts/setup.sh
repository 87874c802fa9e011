#!/usr/bin/env bash
# Installs what the program and its tests need (Debian), registers the ODBC driver name that
# AbreConexion asks for, starts MariaDB (standing in for both MySQL servers) and loads the schema.
set -euo pipefail
cd "$(dirname "$0")/.."

need=""
for p in mono-complete unixodbc odbc-mariadb mariadb-server xvfb xauth; do
    dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need
fi

if ! odbcinst -q -d -n "MySQL ODBC 3.51 Driver" >/dev/null 2>&1; then
    printf '[MySQL ODBC 3.51 Driver]\nDriver=libmaodbc.so\n' > /tmp/subir-facturas-odbc.ini
    odbcinst -i -d -f /tmp/subir-facturas-odbc.ini
fi

# The code names tables without regard to case (FacturasDetalle, Usuarios), as a MySQL server
# on Windows takes them.
printf '[mysqld]\nlower_case_table_names=1\n' > /etc/mysql/mariadb.conf.d/99-subir-facturas.cnf
if [ "$(mysql -N -e 'select @@lower_case_table_names' 2>/dev/null)" != 1 ]; then
    service mariadb restart
fi

mysql < src/db/datos1.sql
mysql < src/db/base_web.sql
mysql datos1 < src/db/comunes.sql
mysql base_web < src/db/comunes.sql
mysql < src/db/usuario.sql
