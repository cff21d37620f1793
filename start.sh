#!/usr/bin/env bash
# Starts the program: builds it when needed, prepares the data folder ./data from the shipped
# schema (src/Schema) and templates (src/Templates) when it is missing, then runs it on Mono.
set -euo pipefail
cd "$(dirname "$0")"
exe=src/bin/Debug/net48/peldeRen.exe
[ -f "$exe" ] || dotnet build src/peldeRen.vbproj -nologo -v:q
if [ ! -d data ]; then
  mkdir -p data/dbase/backup data/Import data/sqlserver data/sage
  cp -r src/Templates/. data/ && rm data/README.md
  mkdir -p data/Custom/Company1 && cp data/Custom/Dashboard.xlsx data/Custom/Company1/
  python3 - <<'PY'
import sqlite3
for db, sql in [("data/dbase/Company1.mdb", "company"), ("data/quabeRix.mdb", "licence"), ("data/Plan.mdb", "plan")]:
    c = sqlite3.connect(db); c.executescript(open("src/Schema/%s.sql" % sql).read()); c.commit(); c.close()
PY
fi
# Sage 50's ODBC DSN: a SQLite file through unixODBC's SQLite driver.
[ -f data/odbc.ini ] || printf '[SageLine50v23]\nDriver=SQLite3\nDatabase=%s/data/sage/SageLine50v23.db\n' "$PWD" > data/odbc.ini
export MONO_IOMAP=all PATH="$PWD/stubs/Office:$PATH" PELDEREN_SQLSERVER_DIR="$PWD/data/sqlserver" ODBCINI="$PWD/data/odbc.ini"
exec mono "$exe" "$@"
