#!/bin/bash
# Starts the stand-in for the ERP's database server, not the ERP itself: PostgreSQL on
# 127.0.0.1:55432 (the program's settings in src/App.config point there), run as user postgres,
# with the databases of baza.sql loaded anew.
set -e
cd "$(dirname "$0")"
export PATH=$PATH:$(ls -d /usr/lib/postgresql/*/bin | tail -n 1)
DANE=/tmp/erp_stand-in_pg
id postgres >/dev/null 2>&1 || useradd --system postgres
if [ ! -f $DANE/PG_VERSION ]; then
    install -d -o postgres $DANE
    su postgres -c "initdb -D $DANE -U postgres -A trust -E UTF8 --locale=C.UTF-8" >/dev/null
fi
su postgres -c "pg_ctl -D $DANE status" >/dev/null ||
    su postgres -c "pg_ctl -D $DANE -o '-h 127.0.0.1 -p 55432 -k /tmp' -l $DANE/log -w start" >/dev/null
psql -h 127.0.0.1 -p 55432 -U postgres -q -v ON_ERROR_STOP=1 -f baza.sql >/dev/null
