#!/usr/bin/env bash
# Installs what the build, the tests and the site need (Debian packages, NuGet restore).
set -euo pipefail
cd "$(dirname "$0")/.."
need=""
for p in mono-complete mono-fastcgi-server4 nginx-light mariadb-server; do
  dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null
fi
dotnet restore Sysazo.Incentive.slnx -v q
