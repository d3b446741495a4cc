#!/usr/bin/env bash
# Starts a private MariaDB on 127.0.0.1 (port $MARIADB_PORT, default 3307) with its data under a
# temporary folder, loads every db/*.sql in name order and creates the user pay/pay.
# Prints the data folder; stop the server with: bash db/stop.sh (same MARIADB_PORT)
set -eu
here=$(cd "$(dirname "$0")" && pwd)
port=${MARIADB_PORT:-3307}
dir=${MARIADB_DIR:-$(mktemp -d /tmp/paydb.XXXXXX)}
chown -R mysql:mysql "$dir" 2>/dev/null || true
mariadb-install-db --user=mysql --datadir="$dir/data" --auth-root-authentication-method=normal >"$dir/install.log" 2>&1
(mariadbd --user=mysql --datadir="$dir/data" --socket="$dir/s.sock" --pid-file="$dir/db.pid" --port="$port" \
  --bind-address=127.0.0.1 --lower-case-table-names=1 --log-bin-trust-function-creators=1 >"$dir/server.log" 2>&1 &)
for i in $(seq 1 60); do mariadb --socket="$dir/s.sock" -uroot -e 'select 1' >/dev/null 2>&1 && break; sleep 1; done
for f in "$here"/*.sql; do [ -e "$f" ] && mariadb --socket="$dir/s.sock" -uroot < "$f"; done
mariadb --socket="$dir/s.sock" -uroot -e "CREATE USER IF NOT EXISTS 'pay'@'127.0.0.1' IDENTIFIED BY 'pay'; GRANT ALL ON *.* TO 'pay'@'127.0.0.1'; FLUSH PRIVILEGES;"
echo "$dir" > "/tmp/paydb.$port.current"
echo "$dir"
