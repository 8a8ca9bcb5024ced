#!/usr/bin/env bash
# Starts the SQL Server stand-in: installs PostgreSQL when it is missing, starts it, makes the
# database afresh with src/schema.sql and sample.sql, then builds and starts the TDS listener in
# the background and waits for its port. SQLSERVER_PORT chooses the port (1433). The listener's
# pid goes to bin/sqlserver.pid, by which the next start stops it.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
root=$(cd "$here/../.." && pwd)
port=${SQLSERVER_PORT:-1433}
if ! ls /usr/lib/postgresql/*/bin/postgres >/dev/null 2>&1; then
  apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y postgresql
fi
ver=$(ls /usr/lib/postgresql | sort -n | tail -1)
pg_lsclusters -h | grep -q "^$ver main" || pg_createcluster "$ver" main
pg_lsclusters -h | grep -q "^$ver main .* online" || pg_ctlcluster "$ver" main start
pidfile="$here/bin/sqlserver.pid"
if [ -f "$pidfile" ]; then kill "$(cat "$pidfile")" 2>/dev/null || true; rm -f "$pidfile"; fi
psql_admin() { runuser -u postgres -- psql -v ON_ERROR_STOP=1 -q "$@"; }
psql_admin -c "drop database if exists telreren with (force)"
psql_admin -tAc "select 1 from pg_roles where rolname='telreren'" | grep -q 1 || psql_admin -c "create role telreren login password 'telreren'"
psql_admin -c "create database telreren owner telreren"
export PGPASSWORD=telreren
for f in "$root/src/schema.sql" "$here/sample.sql"; do
  psql -v ON_ERROR_STOP=1 -q -h localhost -U telreren -d telreren -f "$f"
done
dotnet build "$here/SqlServer.vbproj" -c Release -o "$here/bin/out" -nologo -v q
setsid nohup dotnet "$here/bin/out/SqlServer.dll" "$port" "Host=localhost;Database=telreren;Username=telreren;Password=telreren" > "$here/bin/sqlserver.log" 2>&1 < /dev/null &
echo $! > "$pidfile"
for i in $(seq 1 60); do
  if (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; then echo "SQL Server stand-in ready on port $port"; exit 0; fi
  sleep 1
done
cat "$here/bin/sqlserver.log"; exit 1
