#!/usr/bin/env bash
# Sets up the local PostgreSQL database that stands in for Optima's SQL Server: starts this
# machine's PostgreSQL when it is down, creates the role and the database optima when they are
# missing, and loads stubs/optima.sql afresh.
set -euo pipefail
cd "$(dirname "$0")"
read -r wersja klaster _ < <(pg_lsclusters -h)
pg_lsclusters -h | grep -q online || pg_ctlcluster "$wersja" "$klaster" start
psql_postgres() { su postgres -c "psql -tAc \"$1\""; }
[ "$(psql_postgres "SELECT 1 FROM pg_roles WHERE rolname='optima'")" = 1 ] || psql_postgres "CREATE ROLE optima LOGIN PASSWORD 'optima'"
[ "$(psql_postgres "SELECT 1 FROM pg_database WHERE datname='optima'")" = 1 ] || su postgres -c "createdb -E UTF8 -T template0 -O optima optima"
PGPASSWORD=optima psql -q -h localhost -U optima -d optima -v ON_ERROR_STOP=1 -f optima.sql
