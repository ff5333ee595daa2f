#!/usr/bin/env bash
# Builds the site and starts it at http://127.0.0.1:8080/ with its database: PostgreSQL, Mono's ASP.NET
# (FastCGI) and nginx. Installs the Debian packages that are missing first.
set -e
cd "$(dirname "$0")"
root=$PWD
command -v fastcgi-mono-server4 >/dev/null && command -v nginx >/dev/null ||
    { apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y mono-fastcgi-server4 nginx-light; }
dotnet build src/App.vbproj

pg_ctlcluster 15 main start 2>/dev/null || true
sql() { su postgres -c "psql -qtAc \"$1\""; }
[ "$(sql "SELECT 1 FROM pg_roles WHERE rolname = 'backend'")" = 1 ] || sql "CREATE ROLE backend LOGIN PASSWORD 'backend'"
[ "$(sql "SELECT 1 FROM pg_database WHERE datname = 'backend'")" = 1 ] || sql "CREATE DATABASE backend OWNER backend"
PGPASSWORD=backend psql -q -h localhost -U backend -d backend -f src/App_Data/schema.sql

pkill -f fastcgi-mono-server4 || true
nginx -s stop -c /tmp/backend-nginx.conf 2>/dev/null || true
PATH=$root/stubs:$PATH MONO_IOMAP=all nohup fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:9000 \
    > /tmp/backend-mono.log 2>&1 &
cat > /tmp/backend-nginx.conf <<CONF
events {}
pid /tmp/backend-nginx.pid;
http {
    server {
        listen 8080;
        root $root/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:9000;
        }
    }
}
CONF
nginx -c /tmp/backend-nginx.conf
until curl -sf -o /dev/null http://127.0.0.1:8080/signin.ashx; do sleep 1; done
echo "Serving http://127.0.0.1:8080/admin/passwordresetportal/badpasswords/default.aspx"
