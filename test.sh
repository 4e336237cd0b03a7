#!/usr/bin/env bash
# Builds the library, the example and the tests, and runs all tests under Mono.
set -euo pipefail
cd "$(dirname "$0")"
source ./setup.sh
dotnet build tests/tests.vbproj -nologo -v quiet -clp:ErrorsOnly
cd tests/bin/Debug/net48
mono "$(find ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472 -name xunit.console.exe)" tests.dll -noshadow -noappdomain
