#!/bin/sh
# Installs the Debian packages that are missing, builds and starts the site in the background,
# runs the tests against it and stops it.
set -e
cd "$(dirname "$0")"
for package in mono-complete mono-fastcgi-server4 nginx-light sqlite3 curl; do
    dpkg -s $package > /dev/null 2>&1 || missing="$missing $package"
done
if [ -n "$missing" ]; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y $missing
fi
setsid ./start.sh > site.log 2>&1 &
site=$!
trap 'kill -- -$site' EXIT
for second in $(seq 120); do
    curl -sf -o /dev/null http://127.0.0.1:8080/ && break
    sleep 1
done
dotnet test tests
