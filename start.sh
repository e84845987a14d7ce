#!/bin/bash
# Builds and starts eLeave: PostgreSQL with the eLeave database, the SQL Server stand-in.
# A second run restarts what runs; ./stop.sh stops it all. Settings come from src/Web.config.
set -e
cd "$(dirname "$0")"
ROOT=$(pwd)
RUN=$ROOT/run
mkdir -p "$RUN"
setting() { sed -n "s/.*key=\"$1\" value=\"\([^\"]*\)\".*/\1/p" src/Web.config; }
DB=$(setting Database); DBPASS=$(setting eLeave); SQLPORT=$(setting Server | sed 's/.*,//')

./build.sh
dotnet build stubs/SqlServer/SqlServer.vbproj -nologo -v q -o "$RUN/sqlserver" >/dev/null

# PostgreSQL, with the role and database named by the settings, loaded from db/.
pg_ctlcluster 15 main start 2>/dev/null || true
psql_su() { su postgres -c "psql -v ON_ERROR_STOP=1 -q $*"; }
psql_su "-tc \"SELECT 1 FROM pg_roles WHERE rolname='$DB'\"" | grep -q 1 ||
  psql_su "-c \"CREATE ROLE $DB LOGIN PASSWORD '$DBPASS'\""
psql_su "-tc \"SELECT 1 FROM pg_database WHERE datname='$DB'\"" | grep -q 1 ||
  psql_su "-c \"CREATE DATABASE $DB OWNER $DB\""
psql_su "-c \"ALTER DATABASE $DB SET datestyle TO 'ISO, MDY'\""
./db/load.sh

# The SQL Server stand-in.
./stop.sh sqlserver
nohup dotnet "$RUN/sqlserver/SqlServer.dll" "$SQLPORT" > "$RUN/sqlserver.log" 2>&1 &
echo $! > "$RUN/sqlserver.pid"
for i in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/$SQLPORT) 2>/dev/null && break; sleep 0.2; done
echo "SQL Server stand-in on 127.0.0.1:$SQLPORT"
