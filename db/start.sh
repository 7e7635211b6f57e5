#!/bin/sh
# Starts the local PostgreSQL, makes the fennoren role and database if absent and loads
# src/schema.sql. It can be run again.
set -e
cd "$(dirname "$0")/.."
if ! ls /usr/lib/postgresql/*/bin/postgres >/dev/null 2>&1; then
    apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y postgresql
fi
pg_lsclusters -h | while read -r version cluster rest; do
    pg_ctlcluster "$version" "$cluster" start >/dev/null 2>&1 || true
done
until su postgres -c "psql -qAtc 'SELECT 1'" >/dev/null 2>&1; do sleep 1; done
su postgres -c "psql -qAtc \"SELECT 1 FROM pg_roles WHERE rolname = 'fennoren'\"" | grep -q 1 ||
    su postgres -c "psql -qc \"CREATE ROLE fennoren LOGIN PASSWORD 'fennoren'\""
su postgres -c "psql -qAtc \"SELECT 1 FROM pg_database WHERE datname = 'fennoren'\"" | grep -q 1 ||
    su postgres -c "createdb -O fennoren fennoren"
PGPASSWORD=fennoren PGOPTIONS=--client-min-messages=warning psql -q -v ON_ERROR_STOP=1 -h localhost -U fennoren -d fennoren -f src/schema.sql
