#!/usr/bin/env bash
# Installs what a fresh Debian machine lacks, starts a throwaway MariaDB on 127.0.0.1 at a port of its
# own and the CUPS scheduler when it is not running (with the queue "Receipt" as the default printer),
# then runs the tests (bash run.sh test) or the example (bash run.sh example), and stops the servers it
# started however they end.
set -eu
cd "$(dirname "$0")"
export MONO_IOMAP=all

missing=""
for package in mono-complete mariadb-server xvfb cups-daemon cups-client; do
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
cups=""
trap 'kill $server $cups 2>/dev/null; wait $server $cups 2>/dev/null; rm -rf "$dbdir"' EXIT
if ! lpstat -r 2>/dev/null | grep -q "is running"; then
    cupsd -f &
    cups=$!
    for _ in $(seq 30); do
        lpstat -r 2>/dev/null | grep -q "is running" && break
        sleep 1
    done
fi
# The stand-in receipt printer: a queue that prints to /dev/null, set as the default printer.
lpadmin -p Receipt -E -v file:///dev/null
lpadmin -d Receipt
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
