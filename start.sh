#!/usr/bin/env bash
# Builds the site and starts it on this machine: PostgreSQL with the schema (database and role
# "dietary"), the Mono FastCGI server on 127.0.0.1:9000 and nginx on 127.0.0.1:8080. Run as root.
# Run again, it rebuilds and restarts the site.
set -euo pipefail
cd "$(dirname "$0")"
mkdir -p run

dotnet build src/App.vbproj -nologo -v q
(cd site && npm ci --no-audit --no-fund --loglevel error)

read -r version cluster < <(pg_lsclusters -h | head -n 1 | cut -d ' ' -f 1,2)
pg_ctlcluster "$version" "$cluster" start 2>/dev/null || pg_ctlcluster "$version" "$cluster" status >/dev/null
psql_admin() { runuser -u postgres -- psql -v ON_ERROR_STOP=1 -qtA "$@"; }
[ "$(psql_admin -c "SELECT 1 FROM pg_roles WHERE rolname = 'dietary'")" = 1 ] ||
    psql_admin -c "CREATE ROLE dietary LOGIN PASSWORD 'dietary'"
[ "$(psql_admin -c "SELECT 1 FROM pg_database WHERE datname = 'dietary'")" = 1 ] ||
    psql_admin -c "CREATE DATABASE dietary OWNER dietary"
PGPASSWORD=dietary PGOPTIONS="-c client_min_messages=warning" psql -h 127.0.0.1 -U dietary -d dietary -v ON_ERROR_STOP=1 -q -f src/Schema.sql

[ -f run/fastcgi.pid ] && kill "$(cat run/fastcgi.pid)" 2>/dev/null && sleep 1 || true
[ -f run/nginx.pid ] && kill "$(cat run/nginx.pid)" 2>/dev/null && sleep 1 || true
setsid fastcgi-mono-server4 /applications=/:"$PWD/site/" /socket=tcp:127.0.0.1:9000 \
    >run/fastcgi.log 2>&1 < /dev/null & echo $! > run/fastcgi.pid
nginx -p "$PWD/" -c site/nginx.conf

url=http://127.0.0.1:8080/Dietary/DietaryQuickview.aspx
for _ in $(seq 60); do
    curl -sf -o /dev/null "$url" && { echo "The dietary quick view: $url"; exit 0; }
    sleep 2
done
echo "The site did not answer at $url; see run/fastcgi.log" >&2
exit 1
