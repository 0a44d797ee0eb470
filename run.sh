#!/usr/bin/env bash
# Sets up and starts the site on 127.0.0.1:${PORT:-8080}.
#   bash run.sh        starts it and stays in the foreground
#   bash run.sh test   starts it, runs the tests, stops it
set -euo pipefail
cd "$(dirname "$0")"
PORT=${PORT:-8080}

PACKAGES="mono-fastcgi-server4 mono-mcs nginx-light postgresql curl"
if ! dpkg -s $PACKAGES >/dev/null 2>&1; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $PACKAGES >/dev/null
fi

# A server that was killed leaves its socket's lock file behind, which stops the next start.
pg_isready -q || rm -f /var/run/postgresql/.s.PGSQL.*.lock
service postgresql start >/dev/null
su postgres -c "psql -q -o /dev/null" <<'SQL'
SET client_min_messages = warning;
SELECT pg_terminate_backend(pid) FROM pg_stat_activity WHERE datname = 'cas';
DROP DATABASE IF EXISTS cas;
DROP ROLE IF EXISTS cas;
CREATE ROLE cas LOGIN PASSWORD 'cas';
CREATE DATABASE cas OWNER cas;
SQL
PGPASSWORD=cas psql -q -h 127.0.0.1 -U cas -d cas -v ON_ERROR_STOP=1 -f db/schema.sql

dotnet build src/App.vbproj -nologo -v q
mkdir -p src/App_Data
sed "s/8080/$PORT/" nginx.conf > /tmp/cas-nginx.conf

fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:9000 &
trap 'kill $! 2>/dev/null; nginx -s stop -p "$PWD" -c /tmp/cas-nginx.conf 2>/dev/null' EXIT
if [ "${1:-}" != test ]; then
    nginx -p "$PWD" -c /tmp/cas-nginx.conf -g 'daemon off;'
    exit
fi
nginx -p "$PWD" -c /tmp/cas-nginx.conf
# The first request compiles the page's markup.
curl -s --retry 30 --retry-connrefused --retry-delay 2 "http://127.0.0.1:$PORT/FA_ProcedureCategoryMarking.aspx" >/dev/null
SITE_URL="http://127.0.0.1:$PORT/" dotnet test tests -nologo
