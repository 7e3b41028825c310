#!/bin/bash
# Starts the Debian PostgreSQL 15 cluster, creates role nns and database nnsmate when missing,
# and loads schema.sql when its tables are not there yet (data already there is kept). Run as root.
set -e
cd "$(dirname "$0")"
pg_lsclusters -h | grep -q '^15 *main ' || pg_createcluster 15 main
pg_ctlcluster 15 main start 2>/dev/null || pg_ctlcluster 15 main status >/dev/null
psql_pg() { su postgres -c "psql -v ON_ERROR_STOP=1 -qAt $*"; }
[ "$(psql_pg "-c \"SELECT 1 FROM pg_roles WHERE rolname='nns'\"")" = 1 ] ||
    psql_pg "-c \"CREATE ROLE nns LOGIN PASSWORD 'nns'\""
[ "$(psql_pg "-c \"SELECT 1 FROM pg_database WHERE datname='nnsmate'\"")" = 1 ] ||
    psql_pg "-c \"CREATE DATABASE nnsmate OWNER nns ENCODING 'UTF8' LC_COLLATE 'C' LC_CTYPE 'C' TEMPLATE template0\""
export PGPASSWORD=nns
[ "$(psql -qAt -h localhost -U nns -d nnsmate -c "SELECT to_regclass('ms_msg') IS NOT NULL")" = t ] ||
    psql -v ON_ERROR_STOP=1 -q -h localhost -U nns -d nnsmate -f schema.sql
echo "nnsmate ready"
