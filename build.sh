#!/bin/sh
# Builds every project in order: the stand-ins, the server, the manager, the setup program
# (which carries the two), then the tests.
# "./build.sh test" also runs the tests under Mono and prints each runner's summary; the
# manager's and setup's tests open windows, so they need a display (xvfb-run -a ./build.sh test).
set -e
cd "$(dirname "$0")"
export MONO_IOMAP=all PATH="$PWD/stubs/cmd/bin:$PATH" MONO_PATH="$PWD/stubs/OleDb/bin:$PWD/stubs/ServiceProcess/bin"
for project in stubs/OleDb/OleDb.vbproj stubs/ServiceProcess/ServiceProcess.vbproj \
               stubs/IWshRuntimeLibrary/IWshRuntimeLibrary.vbproj stubs/cmd/cmd.vbproj \
               src/Server/App.vbproj src/Manager/App.vbproj src/Setup/App.vbproj \
               tests/Server.Tests/Server.Tests.vbproj tests/Manager.Tests/Manager.Tests.vbproj \
               tests/Setup.Tests/Setup.Tests.vbproj; do
  dotnet build "$project" -nologo -v quiet -clp:ErrorsOnly
done
[ "$1" = "test" ] || exit 0
packages="$(dotnet nuget locals global-packages -l | sed "s/^global-packages: //")"
runner="${packages}xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
status=0
for tests in tests/*/bin/*.Tests.dll tests/*/bin/*.Tests.exe; do
  (cd "$(dirname "$tests")" && mono "$runner" "$(basename "$tests")" -parallel none) || status=1
done
exit $status
