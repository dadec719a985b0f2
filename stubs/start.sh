#!/usr/bin/env bash
# Starts MT0504A on the sample database (the Oracle server is a stand-in: SQLite, see README).
# Builds the program, makes the SQLite file beside the exe from src/DB and stubs/sample.sql when it
# is missing (the settings file INI/初期設定.xml, copied beside the exe by the build, names it in
# Xmlオラクル), then runs the exe under Mono. Arguments are handed to the program's command line.
set -e
cd "$(dirname "$0")/.."
dotnet build src/MT0504A.vbproj -nologo -v q
OUT=src/bin/Debug/net48
[ -f "$OUT/MT0504A.db" ] || cat src/DB/schema.sql src/DB/msg.sql stubs/sample.sql | sqlite3 "$OUT/MT0504A.db"
cd "$OUT"
MONO_IOMAP=all exec mono MT0504A.exe "$@"
