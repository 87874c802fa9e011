#!/usr/bin/env bash
# Installs and starts what the tests need (scripts/setup.sh), then builds and runs all tests
# under Mono (on Xvfb where there is no display).
set -euo pipefail
cd "$(dirname "$0")/.."
bash scripts/setup.sh
export MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then
    dotnet test tests/SubirFacturas.Tests
else
    xvfb-run -a dotnet test tests/SubirFacturas.Tests
fi
