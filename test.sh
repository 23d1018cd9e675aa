#!/usr/bin/env bash
# Builds everything and runs all tests: installs Mono and the SMTP server from Debian when missing,
# builds the solution, starts the stand-ins on 127.0.0.1 and runs dotnet test.
set -euo pipefail
cd "$(dirname "$0")"
. stubs/services.sh
install_debian_packages
export MONO_IOMAP=all
dotnet build CFDI40.slnx
trap stop_services EXIT
start_services
salida="$(mktemp)"
rc=0
dotnet test tests/CFDI.Tests.vbproj --no-build 2>&1 | tee "$salida" || rc=$?
echo
sed -nE 's/.*Failed: +([0-9]+), Passed: +([0-9]+).*/\2 passed, \1 failed/p' "$salida"
rm -f "$salida"
exit $rc
