#!/usr/bin/env bash
# Installs what a fresh Debian machine lacks, starts a throwaway MariaDB on 127.0.0.1 at a port of its
# own, then runs the tests (bash run.sh test) or the example (bash run.sh example), and stops the
# server however they end.
set -eu
cd "$(dirname "$0")"
export MONO_IOMAP=all

missing=""
for package in mono-complete mariadb-server xvfb; do
    dpkg -s "$package" >/dev/null 2>&1 || missing="$missing $package"
done
if [ -n "$missing" ]; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y $missing
fi

port=${FRONTUTIL_DB_PORT:-3407}
dbdir=$(mktemp -d)
mariadb-install-db --user=root --datadir="$dbdir/data" >"$dbdir/install.log" 2>&1
mariadbd --user=root --datadir="$dbdir/data" --socket="$dbdir/mysqld.sock" --pid-file="$dbdir/mysqld.pid" \
    --port="$port" --bind-address=127.0.0.1 >"$dbdir/server.log" 2>&1 &
server=$!
trap 'kill $server 2>/dev/null; wait $server 2>/dev/null; rm -rf "$dbdir"' EXIT
for _ in $(seq 60); do
    mariadb-admin --socket="$dbdir/mysqld.sock" ping >/dev/null 2>&1 && break
    sleep 1
done
mariadb --socket="$dbdir/mysqld.sock" -e "CREATE USER 'frontutil'@'127.0.0.1' IDENTIFIED BY 'frontutil';
    GRANT ALL ON *.* TO 'frontutil'@'127.0.0.1';"
export FRONTUTIL_DB="Server=127.0.0.1;Port=$port;User Id=frontutil;Password=frontutil;SslMode=None;CharSet=utf8mb4"

case "${1:-test}" in
    test)
        xvfb-run -a dotnet test tests/FrontUtil.Tests.vbproj
        ;;
    example)
        mariadb --socket="$dbdir/mysqld.sock" -e "CREATE DATABASE frontutil_example"
        cat db/FrontUtil.sql example/sample.sql | mariadb --socket="$dbdir/mysqld.sock" frontutil_example
        dotnet build example/FrontUtilExample.vbproj -o example/bin/run
        (cd example && xvfb-run -a mono bin/run/FrontUtilExample.exe "$FRONTUTIL_DB;Database=frontutil_example")
        ;;
esac
