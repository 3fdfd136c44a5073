#!/usr/bin/env bash
# Starts the local PostgreSQL when it is stopped, and creates the role h0544mt and the database
# (h0544mt, or the one named as the argument) from schema.sql when they are missing.
set -e
db=${1:-h0544mt}
cd "$(dirname "$0")"
pg_lsclusters -h | grep -q ' online' || pg_ctlcluster 15 main start
as_pg() { su postgres -c "$1"; }
as_pg "psql -tAc \"SELECT 1 FROM pg_roles WHERE rolname = 'h0544mt'\"" | grep -q 1 ||
    as_pg "psql -c \"CREATE ROLE h0544mt LOGIN CREATEDB PASSWORD 'h0544mt'\""
if ! as_pg "psql -tAc \"SELECT 1 FROM pg_database WHERE datname = '$db'\"" | grep -q 1; then
    as_pg "createdb -O h0544mt $db"
    PGPASSWORD=h0544mt psql -q -h localhost -U h0544mt -d $db -v ON_ERROR_STOP=1 -f schema.sql
fi
