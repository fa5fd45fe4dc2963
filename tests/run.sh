#!/usr/bin/env bash
# Builds everything, starts the search-service stand-in and runs the tests under Mono (the forms
# under Xvfb), then stops the stand-in.
set -eu
cd "$(dirname "$0")/.."
dotnet build GMExcelAddIn.slnx -nologo -v q
. stubs/GmWebSearch/serve.sh
xvfb-run -a mono tests/bin/Debug/net48/GMExcelAddIn.Tests.exe -noColor
