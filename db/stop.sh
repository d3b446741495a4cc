#!/usr/bin/env bash
# Stops the server that db/start.sh started.
dir=${1:-$(cat /tmp/paydb.current 2>/dev/null)}
[ -n "$dir" ] && [ -f "$dir/db.pid" ] && kill "$(cat "$dir/db.pid")" 2>/dev/null
exit 0
