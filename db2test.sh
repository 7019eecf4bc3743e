#!/usr/bin/env bash
# Builds DB2_Test and its stand-ins, starts the services it needs (PostgreSQL for the DB2 data
# source, HostServer for the HOST database), then starts the program, or with "test" runs the tests.
set -euo pipefail
cd "$(dirname "$0")"
export ODBCINI="$PWD/stubs/odbc.ini"

pg_lsclusters -h | grep -q online || service postgresql start
sql() { su postgres -c "psql -qAt -c \"$1\""; }
[ "$(sql "SELECT 1 FROM pg_roles WHERE rolname = 'db2test'")" = 1 ] || sql "CREATE ROLE db2test LOGIN PASSWORD 'db2test'"
[ "$(sql "SELECT 1 FROM pg_database WHERE datname = 'db2test'")" = 1 ] || sql "CREATE DATABASE db2test OWNER db2test"

projects="src stubs"
[ "${1:-}" = test ] && projects="$projects tests"
for p in $projects; do dotnet build -nologo -v q "$p"; done

mono stubs/bin/Debug/net48/HostServer.exe stubs/host.db src/Host.sql &
host=$!
trap 'kill $host' EXIT
for i in $(seq 50); do (echo > /dev/tcp/127.0.0.1/1433) 2>/dev/null && break; sleep 0.2; done

if [ "${1:-}" = test ]; then
    xvfb-run -a mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/bin/Debug/net48/DB2Test.Tests.dll -parallel none
else
    cd src/bin/Debug/net48 && mono DB2Test.exe
fi
