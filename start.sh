#!/usr/bin/env bash
# Starts MariaDB and the page (Mono's FastCGI server behind nginx on 127.0.0.1:8080); run it again to restart.
set -e
cd "$(dirname "$0")"
/etc/init.d/mariadb start >/dev/null
mysql -e "CREATE DATABASE IF NOT EXISTS pos; CREATE USER IF NOT EXISTS pos@localhost IDENTIFIED BY 'pos'; GRANT ALL ON pos.* TO pos@localhost"
mysql pos < src/schema.sql
dotnet build src/App.vbproj -nologo -v q
while pkill -f fastcgi-mono-server4; do sleep 1; done
nginx -p "$PWD/" -c nginx.conf -s stop 2>/dev/null || true
nohup fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:9000 >/tmp/shoplink-fastcgi.log 2>&1 &
nginx -p "$PWD/" -c nginx.conf
url=http://127.0.0.1:8080/Question_ShopLink.aspx?QDDID=1
for i in $(seq 60); do curl -sf -o /dev/null "$url" && break; sleep 2; done
echo "$url"
