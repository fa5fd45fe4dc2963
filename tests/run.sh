#!/usr/bin/env bash
# Builds everything, starts the search-service stand-in and runs the tests under Mono (the forms
# under Xvfb), then stops the stand-in.
set -eu
cd "$(dirname "$0")/.."
dotnet build GMExcelAddIn.slnx -nologo -v q
# The search-service stand-in answers on 127.0.0.1 while the tests run.
mono stubs/GmWebSearch/bin/GmWebSearchService.dll &
service=$!
trap 'kill $service' EXIT
for _ in $(seq 100); do (echo > /dev/tcp/127.0.0.1/8731) 2>/dev/null && break; sleep 0.2; done
xvfb-run -a mono tests/bin/Debug/net48/GMExcelAddIn.Tests.exe -noColor
