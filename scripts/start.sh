#!/usr/bin/env bash
# Starts the program: installs and starts what it needs (scripts/setup.sh), builds it, puts the
# shipped "Subir Facturas.ini" beside the exe when none is there, and runs it under Mono
# (under Xvfb where there is no display).
set -euo pipefail
cd "$(dirname "$0")/.."
bash scripts/setup.sh
dotnet build src/SubirFacturas.vbproj -c Release -o out/app -v q -nologo
[ -f "out/app/Subir Facturas.ini" ] || cp "src/Subir Facturas.ini" "out/app/Subir Facturas.ini"
export MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then
    exec mono out/app/SubirFacturas.exe
else
    exec xvfb-run -a mono out/app/SubirFacturas.exe
fi
