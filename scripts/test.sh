#!/bin/bash
# Builds the store, starts it (MariaDB, Apache on http://127.0.0.1:8080/) and runs the tests.
set -e
cd "$(dirname "$0")/.."
bash scripts/start.sh
dotnet test tests/Tests.vbproj -nologo
