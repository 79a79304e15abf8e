#!/usr/bin/env bash
# Installs what the machine lacks, builds and starts the page (host/start.sh), then runs the tests against it.
set -eu
cd "$(dirname "$0")/.."
packages="mono-complete mono-fastcgi-server4 nginx-light mariadb-server"
if ! dpkg -s $packages >/dev/null 2>&1; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y $packages
fi
bash host/start.sh
dotnet test tests -nologo
