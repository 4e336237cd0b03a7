#!/usr/bin/env bash
# Builds the example and starts it: the variable screen opens; when it closes, the example prints
# the dialog result and the variables' values.
set -euo pipefail
cd "$(dirname "$0")"
source ./setup.sh
dotnet build example/example.vbproj -nologo -v quiet -clp:ErrorsOnly
mono example/bin/Debug/net48/example.exe
