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
dotnet build MetaDataOrganizer.sln
# The tests start the program as a new user, whose first scan ticks My Documents: under Mono that is
# $HOME, so they get an empty home of their own rather than the machine's.
export HOME=$(mktemp -d)
# One test project at a time; the tests and projects that failed are named again at the end. A project
# that fails is run once more, as a busy machine can slow a window test past one of its waits. A run
# that still hangs is ended after 25 minutes (the window tests take about 8).
failed="" retried="" log=$(mktemp)
for project in tests/*/*.*proj; do
  for attempt in 1 2; do
    if timeout -k 30 1500 xvfb-run -a dotnet test "$project" --no-build --logger "console;verbosity=normal" 2>&1 | tee -a "$log"; then break; fi
    if [ $attempt = 1 ]; then retried="$retried $project"; else failed="$failed $project"; fi
  done
done
if [ -n "$retried" ]; then grep -E "^ +Failed |Test Run Aborted|crashed" "$log" || true; echo "Failed once, run again:$retried"; fi
if [ -n "$failed" ]; then echo "Failed test projects:$failed"; exit 1; fi
echo "All test projects passed."
