#!/usr/bin/env bash
# Builds the page and starts it: MariaDB with the schema, the FastCGI Mono server and nginx, all on loopback.
set -eu
cd "$(dirname "$0")/.."
root=$PWD
mkdir -p host/run
for pidfile in host/run/fastcgi.pid host/run/nginx.pid; do
    [ -f $pidfile ] && kill "$(cat $pidfile)" 2>/dev/null || true
done
npm ci --no-audit --no-fund
dotnet build src/App.vbproj -nologo -v q
pgrep -x mariadbd >/dev/null || service mariadb start
mariadb -e "CREATE DATABASE IF NOT EXISTS bloodbank; CREATE USER IF NOT EXISTS 'bloodbank'@'127.0.0.1' IDENTIFIED BY 'bloodbank';
    GRANT ALL ON bloodbank.* TO 'bloodbank'@'127.0.0.1';"
mariadb bloodbank < src/App_Data/schema.sql
PATH="$root/host:$PATH" MONO_IOMAP=all setsid fastcgi-mono-server4 --applications=/:"$root/src" --socket=tcp:127.0.0.1:9000 \
    > host/run/fastcgi.log 2>&1 < /dev/null & echo $! > host/run/fastcgi.pid
sleep 1
nginx -p "$root/host/" -c nginx.conf
url=http://127.0.0.1:8080/BloodBank/BBLabResultView.aspx
for i in $(seq 60); do curl -s -o /dev/null "$url" && break; sleep 1; done
echo "$url"
