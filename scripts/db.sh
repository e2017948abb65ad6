#!/bin/bash
# Starts PostgreSQL 15, makes role and database "sybevan" if missing, loads the module schema.
# Run as root; safe to run again.
set -e
sql="$(dirname "$0")/../src/SYBEVAN_LogIn.sql"
pg_lsclusters -h | grep -q '^15 \+main ' || pg_createcluster 15 main >/dev/null
pg_ctlcluster 15 main status >/dev/null 2>&1 || pg_ctlcluster 15 main start
as_pg() { (cd / && runuser -u postgres -- psql -qAtX -v ON_ERROR_STOP=1 "$@"); }
as_pg -c "SELECT 1 FROM pg_roles WHERE rolname='sybevan'" | grep -q 1 ||
  as_pg -c "CREATE ROLE sybevan LOGIN PASSWORD 'sybevan'"
as_pg -c "SELECT 1 FROM pg_database WHERE datname='sybevan'" | grep -q 1 ||
  as_pg -c "CREATE DATABASE sybevan OWNER sybevan"
PGPASSWORD=sybevan PGOPTIONS='-c client_min_messages=warning' \
  psql -qX -v ON_ERROR_STOP=1 -h 127.0.0.1 -U sybevan -d sybevan -f "$sql"
