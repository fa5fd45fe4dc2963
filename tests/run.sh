#!/usr/bin/env bash
# Builds everything and runs the tests under Mono (the forms under Xvfb).
set -eu
cd "$(dirname "$0")/.."
dotnet build GMExcelAddIn.slnx -nologo -v q
xvfb-run -a mono "$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/bin/Debug/net48/GMExcelAddIn.Tests.dll
