#!/bin/sh
# Builds every project in order: the stand-ins, the server, then the tests.
# "./build.sh test" also runs the tests under Mono and prints each runner's summary.
set -e
cd "$(dirname "$0")"
export MONO_IOMAP=all
for project in stubs/OleDb/OleDb.vbproj stubs/ServiceProcess/ServiceProcess.vbproj \
               001_part/src/App.vbproj tests/Server.Tests/Server.Tests.vbproj; do
  dotnet build "$project" -nologo -v quiet -clp:ErrorsOnly
done
[ "$1" = "test" ] || exit 0
packages="$(dotnet nuget locals global-packages -l | sed "s/^global-packages: //")"
runner="${packages}xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
status=0
for tests in tests/*/bin/*.Tests.dll; do
  (cd "$(dirname "$tests")" && mono "$runner" "$(basename "$tests")" -parallel none) || status=1
done
exit $status
