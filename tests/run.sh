#!/usr/bin/env bash
# Builds the program, its stand-ins and the tests, then runs the tests under Mono with xunit's console runner.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build Tests.vbproj -nologo -v q -clp:ErrorsOnly
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
cd bin/Debug/net48
# The runner is started from a copy beside the tests, so AppDomain's BaseDirectory is this folder.
cp "$(dirname "$runner")"/xunit.* .
MONO_IOMAP=all mono xunit.console.exe Tests.dll -noappdomain
