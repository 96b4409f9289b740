#!/bin/bash
# Stops what run/start.sh started.
cd "$(dirname "$0")/.."
RUN="$PWD/.run"
[ -f "$RUN/nginx.pid" ] && nginx -c "$RUN/nginx.conf" -s stop 2>/dev/null
for p in fastcgi sqlserver; do
  [ -f "$RUN/$p.pid" ] && kill "$(cat "$RUN/$p.pid")" 2>/dev/null; rm -f "$RUN/$p.pid"
done
bash run/mariadb.sh stop
exit 0
