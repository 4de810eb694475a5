#!/usr/bin/env bash
# Builds the site, loads PostgreSQL with db/schema.sql and db/sample.sql, and serves src/ on
# localhost through fastcgi-mono-server4 behind nginx.
set -euo pipefail
cd "$(dirname "$0")"
PORT=8088
FASTCGI_PORT=9081
export PGOPTIONS="-c client_min_messages=warning"

dotnet build src -v q -nologo

service postgresql start
runuser -u postgres -- psql -q -v ON_ERROR_STOP=1 <<'SQL'
DROP DATABASE IF EXISTS fennoren WITH (FORCE);
DROP ROLE IF EXISTS fennoren;
CREATE ROLE fennoren LOGIN PASSWORD 'fennoren';
CREATE DATABASE fennoren OWNER fennoren;
SQL
PGPASSWORD=fennoren psql -q -v ON_ERROR_STOP=1 -h localhost -U fennoren -d fennoren -f db/schema.sql -f db/sample.sql

pkill -f "fastcgi-mono-server4.*$FASTCGI_PORT" || true
[ -f /tmp/fennoren-nginx.pid ] && nginx -s quit -c /tmp/fennoren-nginx.conf 2>/dev/null || true
nohup fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:$FASTCGI_PORT >/tmp/fennoren-fastcgi.log 2>&1 &
cat >/tmp/fennoren-nginx.conf <<CONF
pid /tmp/fennoren-nginx.pid;
error_log /tmp/fennoren-nginx.log;
events {}
http {
    access_log off;
    server {
        listen 127.0.0.1:$PORT;
        root $PWD/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
            fastcgi_pass 127.0.0.1:$FASTCGI_PORT;
        }
    }
}
CONF
sleep 1
nginx -c /tmp/fennoren-nginx.conf
for i in $(seq 60); do (exec 3<>/dev/tcp/127.0.0.1/$FASTCGI_PORT) 2>/dev/null && break; sleep 1; done
echo "Serving http://localhost:$PORT/WebForm1.aspx"
