#!/usr/bin/env bash
# The README's test command: installs what is missing, starts a private MariaDB on 127.0.0.1,
# loads db/, builds the solution, runs every test project under Mono, stops the server.
# Exits non-zero on any failure.
set -u
cd "$(dirname "$0")"
need=""
command -v mono >/dev/null 2>&1 || need="$need mono-runtime mono-devel"
command -v mariadbd >/dev/null 2>&1 || need="$need mariadb-server"
command -v gcc >/dev/null 2>&1 || need="$need gcc"
if [ -n "$need" ]; then
  (apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y $need) >/tmp/paytests-apt.log 2>&1 || { tail -20 /tmp/paytests-apt.log; exit 1; }
fi
export MONO_IOMAP=all
port=${MARIADB_PORT:-3307}
while (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null; do port=$((port + 1)); done
export MARIADB_PORT=$port
export MARIADB_DIR=$(mktemp -d /tmp/paydb.XXXXXX)
trap 'bash db/stop.sh "$MARIADB_DIR"; rm -rf "$MARIADB_DIR" "/tmp/paydb.$port.current"' EXIT
bash db/start.sh >/dev/null || { tail -n 20 "$MARIADB_DIR"/*.log; echo "database did not start"; exit 1; }
dotnet build PaymentBackOffice.sln -v q -clp:ErrorsOnly -nologo || { echo "build failed"; exit 1; }
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
passed=0; failed=0; skipped=0; status=0
for dll in tests/*/bin/Debug/net48/*.Tests.dll; do
  [ -e "$dll" ] || continue
  out=$(mono "$runner" "$dll" -noshadow 2>&1); rc=$?
  echo "$out"
  line=$(echo "$out" | grep -E 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+' | tail -1)
  t=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/'); f=$(echo "$line" | sed -E 's/.*Failed: ([0-9]+).*/\1/'); e=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+).*/\1/'); s=$(echo "$line" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
  if [ -z "$line" ]; then status=1; failed=$((failed + 1)); continue; fi
  passed=$((passed + t - f - s)); failed=$((failed + f + e)); skipped=$((skipped + s))
  [ "$rc" -eq 0 ] || status=1
done
echo "$passed passed, $failed failed, $skipped skipped"
[ "$passed" -gt 0 ] || status=1
exit $status
