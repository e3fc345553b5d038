#!/bin/bash
# Builds the site and serves it on 127.0.0.1:${PORT:-8080}: nginx in front of Mono's FastCGI server.
set -e
cd "$(dirname "$0")/.."
root=$PWD
port=${PORT:-8080}
dotnet build src/App.vbproj -nologo -v q
dotnet build stubs/Host/Host.vbproj -nologo -v q
[ -f src/App_Data/site.db ] || sqlite3 src/App_Data/site.db < src/App_Data/schema.sql
# An ending process leaves pgrep's sight before it frees the port: wait until it is gone.
for pid in $(pgrep -f fastcgi-mono-server4); do kill $pid; while kill -0 $pid 2> /dev/null; do sleep 0.2; done; done
[ -f /tmp/pstrength-nginx.pid ] && nginx -s stop -c /tmp/pstrength-nginx.conf 2>/dev/null || true
export PATH=$root/stubs:$PATH
nohup fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:9000 < /dev/null > /tmp/pstrength-mono.log 2>&1 &
sed "s#ROOT#$root/src#; s#PORT#$port#" host/nginx.conf > /tmp/pstrength-nginx.conf
nginx -c /tmp/pstrength-nginx.conf < /dev/null > /dev/null 2>&1
for attempt in $(seq 60); do curl -sf -o /dev/null "http://127.0.0.1:$port/signin.aspx" && break || sleep 0.5; done
echo "http://127.0.0.1:$port/admin/pstrength/Default.aspx"
