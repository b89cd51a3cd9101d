#!/usr/bin/env bash
# Starts H2162KC 会計売上詳細表: brings up PostgreSQL with the schema when it is not up, builds
# the program and runs it under Mono.
set -e
cd "$(dirname "$0")"
bash scripts/dbup.sh h2162kc
dotnet build src/H2162KC.vbproj -nologo -v q
MONO_IOMAP=all exec mono src/bin/Debug/net48/H2162KC.exe "$@"
