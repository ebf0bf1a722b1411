#!/usr/bin/env bash
# Builds the site and starts it on 127.0.0.1: PostgreSQL (port 5433, database opbills made from db/schema.sql),
# fastcgi-mono-server4 (port 9001) and nginx (port 8080). With --fresh the database is made anew.
set -euo pipefail
cd "$(dirname "$0")/.."
ROOT=$PWD
RUN=${RUN:-/tmp/opbills}
PGBIN=$(ls -d /usr/lib/postgresql/*/bin | tail -n 1)
mkdir -p "$RUN" src/App_Data src/Scripts

dotnet build src/App.vbproj -nologo -v q
[ -f node_modules/jquery/dist/jquery.min.js ] || npm install --no-audit --no-fund --silent
cp node_modules/jquery/dist/jquery.min.js src/Scripts/
ln -sf ../stubs/Login.aspx src/Login.aspx

if [ ! -f "$RUN/pg/PG_VERSION" ]; then
  install -d -o postgres "$RUN/pg"
  runuser -u postgres -- "$PGBIN/initdb" -D "$RUN/pg" -A trust -U postgres >/dev/null
fi
runuser -u postgres -- "$PGBIN/pg_ctl" -D "$RUN/pg" -l "$RUN/pg/server.log" -w -o "-p 5433 -k /tmp -c listen_addresses=127.0.0.1" start >/dev/null
export PGOPTIONS="-c client_min_messages=warning"
psql="psql -h 127.0.0.1 -p 5433 -U postgres -v ON_ERROR_STOP=1 -q"
[ "${1:-}" = --fresh ] && $psql -c "DROP DATABASE IF EXISTS opbills"
if [ -z "$($psql -tAc "SELECT 1 FROM pg_database WHERE datname = 'opbills'")" ]; then
  $psql -c "CREATE DATABASE opbills"
  $psql -d opbills -f db/schema.sql
fi

PATH="$ROOT/stubs:$PATH" nohup fastcgi-mono-server4 /socket=tcp:127.0.0.1:9001 /applications=/:"$ROOT/src" \
  >"$RUN/fastcgi.log" 2>&1 &
echo $! >"$RUN/fastcgi.pid"
sed -e "s|@ROOT@|$ROOT|g" -e "s|@RUN@|$RUN|g" conf/nginx.conf >"$RUN/nginx.conf"
nginx -c "$RUN/nginx.conf" -e "$RUN/nginx-error.log"
for _ in $(seq 60); do curl -sf -o /dev/null http://127.0.0.1:8080/Login.aspx && break; sleep 1; done
echo "OP bills transfer: http://127.0.0.1:8080/IP_OPBillsTransfer.aspx"
