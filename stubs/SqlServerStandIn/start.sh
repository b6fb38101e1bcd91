#!/usr/bin/env bash
# STAND-IN for SQL Server: installs PostgreSQL if it is missing, loads the sample ERP database
# afresh (podmiot_demo, and podmiot_test for the tests) with the SQL login sa / Haslo_123, builds
# the TDS stand-in and starts it in the background on 127.0.0.1, port $1 (default 1433).
set -eo pipefail
cd "$(dirname "$0")"
PORT=${1:-1433}
if ! command -v pg_ctlcluster >/dev/null; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq postgresql >/dev/null
fi
ver=$(ls /usr/lib/postgresql | sort -n | tail -1)
pg_lsclusters -h | grep -q "^$ver main" || pg_createcluster "$ver" main >/dev/null
pg_ctlcluster "$ver" main start >/dev/null 2>&1 || true
export PGOPTIONS=--client-min-messages=warning
until su postgres -c "psql -qc 'select 1'" >/dev/null 2>&1; do sleep 1; done
su postgres -c "psql -q -v ON_ERROR_STOP=1" <<'SQL'
SELECT 'CREATE ROLE sa LOGIN PASSWORD ''Haslo_123''' WHERE NOT EXISTS (SELECT FROM pg_roles WHERE rolname = 'sa') \gexec
SQL
for db in podmiot_demo podmiot_test; do
  su postgres -c "psql -q -v ON_ERROR_STOP=1" <<SQL
DROP DATABASE IF EXISTS $db WITH (FORCE);
CREATE DATABASE $db OWNER sa ENCODING 'UTF8' TEMPLATE template0;
\c $db
\set owner sa
\i $PWD/setup.sql
SQL
  PGPASSWORD=Haslo_123 psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U sa -d $db -f sample.sql
done
dotnet build -nologo -v q SqlServerStandIn.vbproj >/dev/null
pkill -f "SqlServerStandIn.dll" || true
nohup dotnet bin/Debug/net10.0/SqlServerStandIn.dll "$PORT" > /tmp/SqlServerStandIn.log 2>&1 &
until (echo > /dev/tcp/127.0.0.1/$PORT) 2>/dev/null; do sleep 0.5; done
echo "SQL Server stand-in on 127.0.0.1,$PORT (log /tmp/SqlServerStandIn.log)"
