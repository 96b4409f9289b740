#!/bin/bash
# Starts (start) or stops (stop) the project's own MariaDB: loopback only, port 13306, data under .run/mariadb.
# start also loads db/*.sql in name order into a fresh data folder.
set -e
cd "$(dirname "$0")/.."
RUN="$PWD/.run"; DATA="$RUN/mariadb"; SOCK="$RUN/mariadb.sock"
case "$1" in
start)
  mkdir -p "$RUN"
  rm -rf "$DATA"
  mariadb-install-db --no-defaults --datadir="$DATA" --user=root --auth-root-authentication-method=normal --skip-test-db >"$RUN/mariadb-install.log" 2>&1
  mariadbd --no-defaults --datadir="$DATA" --user=root --bind-address=127.0.0.1 --port=13306 --socket="$SOCK" \
    --pid-file="$RUN/mariadb.pid" --log-error="$RUN/mariadb.log" --skip-log-bin --max-connections=500 --character-set-server=utf8mb4 --collation-server=utf8mb4_general_ci &
  for i in $(seq 1 60); do mariadb --no-defaults -uroot -S "$SOCK" -e "SELECT 1" >/dev/null 2>&1 && break; sleep 0.5; done
  mariadb --no-defaults -uroot -S "$SOCK" -e "CREATE USER 'torriza'@'%' IDENTIFIED BY 'torriza'; GRANT ALL ON *.* TO 'torriza'@'%' WITH GRANT OPTION;"
  for f in db/*.sql; do if [ -e "$f" ]; then mariadb --no-defaults -uroot -S "$SOCK" < "$f"; fi; done
  ;;
stop)
  [ -f "$RUN/mariadb.pid" ] && kill "$(cat "$RUN/mariadb.pid")" 2>/dev/null || true
  for i in $(seq 1 40); do [ -f "$RUN/mariadb.pid" ] || break; sleep 0.25; done
  ;;
esac
