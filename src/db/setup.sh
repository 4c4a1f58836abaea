#!/usr/bin/env bash
# Starts PostgreSQL and, when they are missing, creates the role and the database sk5033 from
# SK5033.sql. Run as root (it uses the postgres account through runuser).
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
read -r ver cluster _ < <(pg_lsclusters -h | head -n 1)
pg_ctlcluster "$ver" "$cluster" start 2>/dev/null || true
until pg_isready -q -h 127.0.0.1; do sleep 1; done
pg() { runuser -u postgres -- psql -v ON_ERROR_STOP=1 -qAt "$@"; }
[ "$(pg -c "SELECT 1 FROM pg_roles WHERE rolname = 'sk5033'")" = 1 ] ||
  pg -c "CREATE ROLE sk5033 LOGIN CREATEDB PASSWORD 'sk5033'"
if [ "$(pg -c "SELECT 1 FROM pg_database WHERE datname = 'sk5033'")" != 1 ]; then
  pg -c "CREATE DATABASE sk5033 OWNER sk5033"
  PGPASSWORD=sk5033 psql -h 127.0.0.1 -U sk5033 -d sk5033 -v ON_ERROR_STOP=1 -q -f "$here/SK5033.sql"
fi
