#!/bin/bash
# Builds and starts eLeave: PostgreSQL with the eLeave database (reloaded from db/), the SQL
# Server stand-in, the mail server, fastcgi-mono-server4 and nginx on 127.0.0.1:8080.
# A second run restarts them; ./stop.sh stops them. Settings come from src/Web.config.
set -e
cd "$(dirname "$0")"
ROOT=$(pwd)
RUN=$ROOT/run
rm -rf "$RUN/mail"; mkdir -p "$RUN" src/images/Signature/Filling src/images/Signature/Endorsement src/images/Signature/Approval
setting() { sed -n "s/.*key=\"$1\" value=\"\([^\"]*\)\".*/\1/p" src/Web.config; }
DB=$(setting Database); DBPASS=$(setting eLeave); SQLPORT=$(setting Server | sed 's/.*,//')
MAILPORT=$(setting MailPorts | cut -d';' -f1)

./build.sh
dotnet build stubs/SqlServer/SqlServer.vbproj -nologo -v q -o "$RUN/sqlserver" >/dev/null
./stop.sh

# PostgreSQL, with the role and database named by the settings, loaded from db/.
pg_ctlcluster 15 main start 2>/dev/null || true
psql_su() { su postgres -c "psql -v ON_ERROR_STOP=1 -q $*"; }
psql_su "-tc \"SELECT 1 FROM pg_roles WHERE rolname='$DB'\"" | grep -q 1 ||
  psql_su "-c \"CREATE ROLE $DB LOGIN PASSWORD '$DBPASS'\""
psql_su "-tc \"SELECT 1 FROM pg_database WHERE datname='$DB'\"" | grep -q 1 ||
  psql_su "-c \"CREATE DATABASE $DB OWNER $DB\""
psql_su "-c \"ALTER DATABASE $DB SET datestyle TO 'ISO, MDY'\""
./db/load.sh

wait_port() { for i in $(seq 150); do (exec 3<>/dev/tcp/127.0.0.1/$1) 2>/dev/null && return 0; sleep 0.2; done; echo "port $1 did not open" >&2; return 1; }

# The SQL Server stand-in.
nohup dotnet "$RUN/sqlserver/SqlServer.dll" "$SQLPORT" > "$RUN/sqlserver.log" 2>&1 &
echo $! > "$RUN/sqlserver.pid"
wait_port "$SQLPORT"

# Mail: Debian's aiosmtpd, keeping every message in the maildir run/mail.
nohup /usr/bin/python3 -m aiosmtpd -n -l "127.0.0.1:$MAILPORT" -c aiosmtpd.handlers.Mailbox "$RUN/mail" > "$RUN/mail.log" 2>&1 &
echo $! > "$RUN/mail.pid"
wait_port "$MAILPORT"

# The web app under fastcgi-mono-server4, behind nginx.
MONO_IOMAP=all nohup fastcgi-mono-server4 --applications=/:"$ROOT/src" --socket=tcp:127.0.0.1:9000 > "$RUN/fastcgi.log" 2>&1 &
echo $! > "$RUN/fastcgi.pid"
wait_port 9000
nginx -p "$ROOT/" -c conf/nginx.conf
wait_port 8080
curl -s -o /dev/null http://127.0.0.1:8080/Login.aspx || true

echo "eLeave is running: http://127.0.0.1:8080/Login.aspx"
echo "Seed users (password pass123): OFF01 approving officer (staff without supervisor), SUP01 endorsing"
echo "supervisor, MGR01 approving manager, HR01 HR. Mail goes to $RUN/mail."
