#!/usr/bin/env bash
# Installs what the build and the tests need, builds the program, its stand-ins and the tests, and runs the tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! command -v sqlite3 >/dev/null || [ ! -f /usr/lib/mono/4.5/Mono.Data.Sqlite.dll ] || ! command -v cupsd >/dev/null; then
  apt-get update -q
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q mono-devel libmono-system-windows-forms4.0-cil libmono-sqlite4.0-cil xvfb xauth sqlite3 cups >/dev/null
fi
# Local CUPS queues printing to nothing, for the print tests: OfficeLaser (the default) and PDF-Writer (refused)
grep -q '^FileDevice Yes' /etc/cups/cups-files.conf || { echo 'FileDevice Yes' >> /etc/cups/cups-files.conf; service cups restart >/dev/null 2>&1 || true; }
pgrep -x cupsd >/dev/null || cupsd
for i in $(seq 40); do lpstat -r >/dev/null 2>&1 && break; sleep 0.25; done
for sQueue in OfficeLaser PDF-Writer; do lpstat -p "$sQueue" >/dev/null 2>&1 || lpadmin -p "$sQueue" -E -v file:///dev/null -m raw 2>/dev/null; done
lpadmin -d OfficeLaser
dotnet build tests/Tests.vbproj -nologo -v q
export MONO_IOMAP=all
xvfb-run -a mono tests/bin/Debug/net48/nunit3-console.exe tests/bin/Debug/net48/Tests.dll --inprocess --noresult "$@"
