#!/usr/bin/env bash
# Builds ArbolAyuda, makes its two databases in the output folder from src/Esquema where they are
# missing, and starts it under Mono (under xvfb-run where there is no display).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build src -nologo -v q
out=src/bin/Debug/net48
mkdir -p "$out/Contenido" "$out/Datos"
[ -f "$out/Contenido/ArbolAyuda.accdb" ] || sqlite3 "$out/Contenido/ArbolAyuda.accdb" < src/Esquema/ArbolAyuda.sql
[ -f "$out/Datos/Estacion.accdb" ] || sqlite3 "$out/Datos/Estacion.accdb" < src/Esquema/Estacion.sql
export MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then exec mono "$out/ArbolAyuda.exe"; fi
exec xvfb-run -a mono "$out/ArbolAyuda.exe"
