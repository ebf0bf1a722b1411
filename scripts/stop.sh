#!/usr/bin/env bash
# Stops what scripts/start.sh started.
cd "$(dirname "$0")/.."
RUN=${RUN:-/tmp/opbills}
[ -f "$RUN/nginx.pid" ] && nginx -c "$RUN/nginx.conf" -e "$RUN/nginx-error.log" -s stop
[ -f "$RUN/fastcgi.pid" ] && kill "$(cat "$RUN/fastcgi.pid")" 2>/dev/null && rm -f "$RUN/fastcgi.pid"
runuser -u postgres -- "$(ls -d /usr/lib/postgresql/*/bin | tail -n 1)/pg_ctl" -D "$RUN/pg" -w stop >/dev/null 2>&1
exit 0
