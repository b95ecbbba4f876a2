#!/usr/bin/env bash
# Installs what the build and the tests need, builds the program, its stand-ins and the tests, and runs the tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! command -v sqlite3 >/dev/null || [ ! -f /usr/lib/mono/4.5/Mono.Data.Sqlite.dll ]; then
  apt-get update -q
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q mono-devel libmono-system-windows-forms4.0-cil libmono-sqlite4.0-cil xvfb xauth sqlite3 >/dev/null
fi
dotnet build tests/Tests.vbproj -nologo -v q
export MONO_IOMAP=all
xvfb-run -a mono tests/bin/Debug/net48/nunit3-console.exe tests/bin/Debug/net48/Tests.dll --inprocess --noresult "$@"
