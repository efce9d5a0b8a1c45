#!/usr/bin/env bash
# Builds the site and the SQL Server stand-in, then runs the tests in tests/, which start the site
# (start.sh) on free ports with a fresh database.
set -eu
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build -nologo -v q src/App.vbproj
dotnet build -nologo -v q stubs/SqlServer/SqlServer.vbproj
dotnet test tests/Tests.vbproj -nologo
