#!/bin/bash
# SQL Server stand-in: starts a PostgreSQL cluster in a temporary folder (made once), creates the
# master and company databases with the schema of 001_ACCTivateApp/src/Database, then starts the
# stand-in in the background. Installs nothing (needs Debian's postgresql and the .NET SDK).
# Settings: SQLSERVER_PORT (14330), PG_PORT (5433), PG_DATA (cluster folder), MASTER_DB, COMPANY_DB.
set -e
here="$(cd "$(dirname "$0")" && pwd)"
schema="$here/../../001_ACCTivateApp/src/Database"
port="${SQLSERVER_PORT:-14330}"
pgport="${PG_PORT:-5433}"
data="${PG_DATA:-${TMPDIR:-/tmp}/sqlserver-standin-pg}"
master="${MASTER_DB:-master}"
company="${COMPANY_DB:-acctivate}"
bin="$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)"
as_pg() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }

if [ ! -s "$data/PG_VERSION" ]; then
  mkdir -p "$data"
  [ "$(id -u)" = 0 ] && chown postgres "$data"
  as_pg "$bin/initdb" -D "$data" -U postgres -A trust -E UTF8 >/dev/null
fi
if ! as_pg "$bin/pg_ctl" -D "$data" status >/dev/null 2>&1; then
  as_pg "$bin/pg_ctl" -D "$data" -l "$data/server.log" -w \
    -o "-p $pgport -k $data -c listen_addresses=127.0.0.1" start >/dev/null
fi
psql=(psql -h 127.0.0.1 -p "$pgport" -U postgres -v ON_ERROR_STOP=1 -q)

dotnet build "$here/SqlServer.vbproj" -v q -nologo -clp:NoSummary -o "$here/bin/run" >/dev/null
standin="$here/bin/run/SqlServerStandIn.dll"

# a database is made once: the compatibility functions, then the tables of its template, then its procedures
load() { # name template procedures
  if [ -z "$("${psql[@]}" -d postgres -tAc "SELECT 1 FROM pg_database WHERE datname = '$1'")" ]; then
    "${psql[@]}" -d postgres -c "CREATE DATABASE $1"
    "${psql[@]}" -d "$1" -f "$here/Compat.sql"
    if [ -f "$schema/$2" ]; then dotnet "$standin" --ddl "$schema/$2" | "${psql[@]}" -d "$1"; fi
    if [ -f "$schema/$3" ]; then "${psql[@]}" -d "$1" -f "$schema/$3"; fi
  fi
}
load "$master" _ACCTMaster.ini Master.sql
load "$company" _AcctIntacct.ini Company.sql

if ! (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; then
  PG_CONNECTION="Host=127.0.0.1;Port=$pgport;Username=postgres" nohup dotnet "$standin" "$port" "$schema"/*.ini "$schema"/*.sql >"$data/standin.log" 2>&1 &
  echo $! >"$data/standin.pid"
  for i in $(seq 50); do (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && break; sleep 0.2; done
fi
echo "SQL Server stand-in on 127.0.0.1,$port (PostgreSQL on port $pgport, databases $master and $company)"
