#!/usr/bin/env bash
# Builds the library, its tests and ServidorSQL (the SQL Server stand-in in stubs/), starts the
# stand-in on 127.0.0.1:14330 with a new SQLite database holding table Acciones (src/Acciones.sql),
# runs every test under Mono with a Mexican Spanish culture, and stops the stand-in.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests -nologo -v q
dotnet build stubs/ServidorSQL -nologo -v q
datos=$(mktemp -d)
dotnet stubs/ServidorSQL/bin/Debug/net10.0/ServidorSQL.dll 14330 "$datos/Sistemas.db" src/Acciones.sql &
servidor=$!
trap 'kill $servidor 2>/dev/null; rm -rf "$datos"' EXIT
for i in $(seq 100); do
  (exec 3<>/dev/tcp/127.0.0.1/14330) 2>/dev/null && break
  sleep 0.1
done
LANG=es_MX.UTF-8 mono tests/bin/Debug/net48/FuncionesGenerales.Tests.exe -noColor "$@"
