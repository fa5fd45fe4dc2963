#!/usr/bin/env bash
# Starts the add-in as a user would: the search-service stand-in, then the Excel stand-in host with
# the add-in loaded (under Xvfb when there is no display). Stops the service when the host closes.
set -eu
cd "$(dirname "$0")/.."
dotnet build GMExcelAddIn.slnx -nologo -v q
. stubs/GmWebSearch/serve.sh
if [ -n "${DISPLAY:-}" ]; then run=; else run="xvfb-run -a"; fi
$run mono stubs/Excel/Host/bin/Debug/net48/ExcelHost.exe
