#!/bin/bash
# Builds and starts everything (as start.sh does), then runs the tests against the running site.
set -e
cd "$(dirname "$0")"
./start.sh
dotnet test tests/Tests.vbproj -nologo -v q --logger "console;verbosity=normal"
