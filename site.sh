#!/bin/bash
# ./site.sh test  : installs what this machine lacks, builds, starts the site on an empty database and runs the tests.
# ./site.sh start : the same, but loads stubs/sample-data.sql and leaves the site running instead of testing.
set -e
cd "$(dirname "$0")"
root=$(pwd)
debs="mono-fastcgi-server4 nginx-light postgresql chromium chromium-driver"
if ! dpkg -s $debs > /dev/null 2>&1; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y --no-install-recommends $debs
fi
npm ci
dotnet build src/App.vbproj

# The servers go first, so that the database can be made again.
[ -f /tmp/auditlog-nginx.pid ] && kill "$(cat /tmp/auditlog-nginx.pid)" 2> /dev/null || true
pkill -f fastcgi-mono-server4 || true
pg_ctlcluster 15 main start > /dev/null 2>&1 || true
su postgres -c "psql -q -c 'DROP DATABASE IF EXISTS auditlog WITH (FORCE)' -c 'DROP ROLE IF EXISTS auditlog' \
    -c \"CREATE ROLE auditlog LOGIN PASSWORD 'auditlog'\" -c 'CREATE DATABASE auditlog OWNER auditlog'"
export PGPASSWORD=auditlog
psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U auditlog auditlog -f src/AuditLog.sql
[ "$1" = start ] && psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U auditlog auditlog -f stubs/sample-data.sql

PATH="$root/stubs:$PATH" MONO_IOMAP=all nohup fastcgi-mono-server4 /applications=/:$root/ /socket=tcp:127.0.0.1:9000 > /tmp/auditlog-mono.log 2>&1 &
nginx -c "$root/stubs/nginx.conf"
for i in $(seq 60); do
    curl -sf -o /dev/null http://127.0.0.1:8080/stubs/Login.aspx && break
    sleep 1
done

if [ "$1" = start ]; then
    echo "Open http://127.0.0.1:8080/src/PatientAuditLog.aspx (sign in with any user name and hospital code, e.g. HO)"
else
    dotnet test tests
fi
