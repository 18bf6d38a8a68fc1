#!/usr/bin/env bash
# Starts TransactionServer with what it needs from stubs/: builds the solution, starts the SQL
# Server stand-in (data in run/db, answering for .\SQLEXPRESS), registers the Excel stand-in as
# Excel registers itself, then runs the program under Mono (inside Xvfb when no display is set)
# with the modem-lines shim preloaded for the modem stand-in. The SQL stand-in stops with it.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build AccessControl.sln -nologo -v q
mkdir -p run
dotnet stubs/sqlserver/bin/Debug/net10.0/sqlserver.dll --data run/db --schema 010_TransactionServer/src/Database \
    --user sa --password YOUR_DB_PASSWORD > run/sqlserver.log 2>&1 &
SQL=$!
trap 'kill $SQL 2>/dev/null' EXIT
until grep -q READY run/sqlserver.log; do sleep 0.2; done
excel=/etc/mono/registry/ClassesRoot/excel.application/curver
mkdir -p "$excel" 2>/dev/null && printf '<values>\n<value name=""\ntype="string">Excel.Application.14</value>\n</values>\n' > "$excel/values.xml" || true
export MONO_IOMAP=all LD_PRELOAD="$PWD/stubs/native/bin/libmodemlines.so"
cd 010_TransactionServer/src/bin/Debug/net48
if [ -n "${DISPLAY:-}" ]; then mono TransactionServer.exe; else xvfb-run -a mono TransactionServer.exe; fi
