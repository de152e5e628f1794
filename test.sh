#!/bin/bash
# Builds the three parts, their examples and the tests, then runs the tests under Mono (forms under Xvfb).
set -e
cd "$(dirname "$0")"
export MONO_IOMAP=all
bash .ci/firebird.sh
for project in 002_DSProxySetting/example/Example.vbproj 003_Connections/example/Example.vbproj tests/Tests.vbproj; do
    dotnet build "$project" -nologo -v q
done
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
xvfb-run -a mono "$runner" tests/bin/Debug/net48/Tests.dll -noshadow
