#!/usr/bin/env bash
# Stops the server that db/start.sh started (on port $MARIADB_PORT, default 3307, or in the given data
# folder) and waits until it has exited.
dir=${1:-$(cat "/tmp/paydb.${MARIADB_PORT:-3307}.current" 2>/dev/null)}
[ -n "$dir" ] && [ -f "$dir/db.pid" ] || exit 0
pid=$(cat "$dir/db.pid")
kill "$pid" 2>/dev/null
for i in $(seq 1 60); do kill -0 "$pid" 2>/dev/null || break; sleep 0.5; done
exit 0
