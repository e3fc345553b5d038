#!/bin/bash
# Installs what is missing, builds and starts the site, then runs the tests against it.
set -e
cd "$(dirname "$0")/.."
packages="mono-fastcgi-server4 nginx-light libmono-sqlite4.0-cil sqlite3 curl"
dpkg -s $packages > /dev/null 2>&1 || {
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $packages > /dev/null
}
./host/start.sh
dotnet test tests/Tests.vbproj
