#!/usr/bin/env bash
# Starts (or with "stop", stops) the SQL Server stand-in for tests and tries: a private PostgreSQL cluster on
# 127.0.0.1:$STANDIN_PG_PORT (54329) and the stand-in on 127.0.0.1:$STANDIN_PORT (14330), database "melroro",
# created from 008's store model. Connection string for the program and the tests:
#   Data Source=127.0.0.1,14330;Initial Catalog=melroro;User ID=sa;Password=standin
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
root=$(cd "$here/../.." && pwd)
pgport=${STANDIN_PG_PORT:-54329}
port=${STANDIN_PORT:-14330}
data=${STANDIN_DATA:-/tmp/sqlserver-standin}
listening() { (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; }
as_pg() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }

if ! ls /usr/lib/postgresql/*/bin/pg_ctl >/dev/null 2>&1; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq postgresql postgresql-contrib >/dev/null
fi
bin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)

if [ "${1:-}" = stop ]; then
  pkill -f "SqlServerStandIn.exe $port" || true
  [ -d "$data/pg" ] && as_pg "$bin/pg_ctl" -D "$data/pg" -m fast stop >/dev/null || true
  exit 0
fi

mkdir -p "$data"
if ! "$bin/pg_isready" -h 127.0.0.1 -p "$pgport" -q; then
  [ "$(id -u)" = 0 ] && chown postgres "$data"
  [ -f "$data/pg/PG_VERSION" ] || as_pg "$bin/initdb" -D "$data/pg" -U postgres -A trust -E UTF8 --locale=C >/dev/null
  # SQL Server takes thousands of connections, and the program and the tests keep many open (pooled or never closed).
  as_pg "$bin/pg_ctl" -D "$data/pg" -l "$data/pg.log" -w \
    -o "-p $pgport -k $data -c listen_addresses=127.0.0.1 -c max_connections=1000" start >/dev/null
fi
psql -h 127.0.0.1 -p "$pgport" -U postgres -tAc "SELECT 1 FROM pg_database WHERE datname = 'melroro'" | grep -q 1 ||
  psql -h 127.0.0.1 -p "$pgport" -U postgres -qc "CREATE DATABASE melroro"

exe="$here/bin/Debug/net48/SqlServerStandIn.exe"
if ! listening; then
  dotnet build "$here/SqlServer.csproj" -v q -nologo >/dev/null
  nohup mono "$exe" "$port" "Host=127.0.0.1;Port=$pgport;Username=postgres;Database=melroro" \
    "$root/008_JalraTorEntityFramework/src/JalraTorModel.ssdl" > "$data/standin.log" 2>&1 &
  for _ in $(seq 1 60); do listening && break; sleep 0.5; done
fi
listening || { cat "$data/standin.log"; echo "the stand-in did not start" >&2; exit 1; }
echo "SQL Server stand-in on 127.0.0.1,$port (log: $data/standin.log)"
