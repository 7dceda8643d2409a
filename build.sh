#!/usr/bin/env bash
# Installs the Debian packages this machine lacks, builds every project and runs every test under Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
packages="mono-complete xvfb xauth gcc gss-ntlmssp libsqlite3-0"
if ! dpkg -s $packages >/dev/null 2>&1; then
  sudo=""; [ "$(id -u)" = 0 ] || sudo=sudo
  $sudo apt-get update
  DEBIAN_FRONTEND=noninteractive $sudo apt-get install -y $packages
fi
export MONO_IOMAP=all
xvfb-run -a dotnet test MetaDataOrganizer.sln
