#!/usr/bin/env bash
# Runs a command beside the SQL Server stand-in: starts a throwaway PostgreSQL cluster, loads
# stubs/schema.sql (and stubs/demo.sql with --demo), starts the stand-in on 127.0.0.1:8058, runs
# the command, then stops both. Usage: bash stubs/sqlserver.sh [--demo] command...
set -u
here=$(cd "$(dirname "$0")" && pwd)
demo=0
if [ "${1:-}" = "--demo" ]; then demo=1; shift; fi
pgbin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -n 1)
port=${PG_PUERTO:-54329}
dir=$(mktemp -d /tmp/cierre-pg.XXXXXX)
como_pg() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }
[ "$(id -u)" = 0 ] && chown postgres "$dir"
como_pg "$pgbin/initdb" -D "$dir/data" -U postgres --auth=trust -E UTF8 >/dev/null || exit 1
como_pg "$pgbin/pg_ctl" -D "$dir/data" -l "$dir/log" -w -o "-p $port -k $dir -c listen_addresses=127.0.0.1" start >/dev/null || exit 1
servidor=
parar() {
    [ -n "$servidor" ] && kill "$servidor" 2>/dev/null
    como_pg "$pgbin/pg_ctl" -D "$dir/data" -m fast stop >/dev/null
    rm -rf "$dir"
}
trap parar EXIT
sql() { psql -h 127.0.0.1 -p "$port" -U postgres -v ON_ERROR_STOP=1 -q "$@"; }
sql -d postgres -c "CREATE DATABASE rd083bd02" || exit 1
sql -d rd083bd02 -f "$here/schema.sql" || exit 1
if [ $demo = 1 ]; then sql -d rd083bd02 -f "$here/demo.sql" || exit 1; fi
PG_CONEXION="Host=127.0.0.1;Port=$port;Username=postgres;Database=rd083bd02" \
    dotnet "$here/SqlServer/bin/Debug/net10.0/SqlServer.dll" 8058 &
servidor=$!
for _ in $(seq 100); do
    (echo > /dev/tcp/127.0.0.1/8058) 2>/dev/null && break
    sleep 0.2
done
"$@"
