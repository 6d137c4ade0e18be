#!/usr/bin/env bash
# Builds the program, the CAD stand-in and the tests, and runs all tests under Mono and Xvfb.
set -eo pipefail
cd "$(dirname "$0")"
dotnet build NestSw.Tests.vbproj -nologo -v q -clp:ErrorsOnly
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
XDG_DATA_HOME="$(mktemp -d)" LANG=de_DE.UTF-8 MONO_IOMAP=all timeout 1200 xvfb-run -a -s "-screen 0 1920x1080x24" mono "$runner" bin/Debug/net48/NestSw.Tests.dll -noshadow -parallel none 2>&1 | tee /tmp/nestsw-tests.log || true
total=$(grep -oP 'Total: \K\d+' /tmp/nestsw-tests.log | tail -1); failed=$(grep -oP 'Failed: \K\d+' /tmp/nestsw-tests.log | tail -1); errors=$(grep -oP 'Errors: \K\d+' /tmp/nestsw-tests.log | tail -1)
echo "$((total - failed)) passed, $((failed + errors)) failed"
[ "$total" -gt 0 ] && [ "$failed" -eq 0 ] && [ "$errors" -eq 0 ]
