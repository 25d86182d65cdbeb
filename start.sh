#!/usr/bin/env bash
# Starts the program: builds it, starts the SQL Server stand-in on port 14333 with the database
# file velvatix.db (made from db/velvatix.sql when it is new), then the parts host. Without a
# display it runs under Xvfb. Its arguments go to the program ("/debug": debug mode).
set -eu
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build velvatix.sln -nologo -v q >/dev/null
mono stubs/SqlServer/bin/Debug/SqlServerStandIn.exe 14333 "${VELVATIX_DB:-velvatix.db}" > /tmp/velvatix-sqlserver.log 2>&1 &
server=$!
trap 'kill $server 2>/dev/null' EXIT
until grep -q listening /tmp/velvatix-sqlserver.log; do sleep 0.2; kill -0 $server || { cat /tmp/velvatix-sqlserver.log; exit 1; }; done
if [ -n "${DISPLAY:-}" ]; then mono PartsHost/src/bin/Debug/PartsHost.exe "$@"; else xvfb-run -a mono PartsHost/src/bin/Debug/PartsHost.exe "$@"; fi
