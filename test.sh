#!/usr/bin/env bash
# Builds, starts the database and the site (start.sh), then runs the tests under Mono.
set -euo pipefail
cd "$(dirname "$0")"
./start.sh
dotnet build tests -v q -nologo
mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/bin/Debug/net48/FennorenTOTransaction.Tests.dll
