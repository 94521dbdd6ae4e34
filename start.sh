#!/usr/bin/env bash
# Installs what the site needs, starts MariaDB, builds the page and serves it on http://127.0.0.1:8080/
set -euo pipefail
cd "$(dirname "$0")"
root=$(pwd)
mkdir -p .run

packages="mono-complete mono-fastcgi-server4 nginx-light mariadb-server"
if ! dpkg -s $packages > /dev/null 2>&1; then
    apt-get update -q
    DEBIAN_FRONTEND=noninteractive apt-get install -y -q $packages
fi

if ! mysqladmin ping > /dev/null 2>&1; then
    service mariadb start > .run/mariadb.log 2>&1
fi
mysql -e "CREATE DATABASE IF NOT EXISTS stockcard;
    CREATE USER IF NOT EXISTS 'stockcard'@'localhost' IDENTIFIED BY 'stockcard';
    GRANT ALL ON stockcard.* TO 'stockcard'@'localhost';"
mysql stockcard < db/schema.sql

dotnet build src/App.vbproj -nologo -v q

if ! (exec 3<> /dev/tcp/127.0.0.1/9000) 2> /dev/null; then
    MONO_IOMAP=all nohup fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:9000 \
        > .run/fastcgi.log 2>&1 &
    echo $! > .run/fastcgi.pid
fi
if ! (exec 3<> /dev/tcp/127.0.0.1/8080) 2> /dev/null; then
    nginx -p "$root/.run/" -c "$root/nginx.conf"
fi

for i in $(seq 60); do
    case $(curl -s -o /dev/null -w '%{http_code}' http://127.0.0.1:8080/StockCardDetail.aspx || true) in
        000|502|504) sleep 1 ;;
        *) exit 0 ;;
    esac
done
echo "the site did not answer on http://127.0.0.1:8080/" >&2
exit 1
