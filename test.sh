#!/usr/bin/env bash
# Builds, starts the site in both modes (./start.sh), runs the tests in tests/, and stops what it started.
set -uo pipefail
cd "$(dirname "$0")"
./start.sh single && ./start.sh hosted || { ./stop.sh; exit 1; }
dotnet test tests/StoreLocator.Tests.vbproj -nologo
status=$?
./stop.sh
exit $status
