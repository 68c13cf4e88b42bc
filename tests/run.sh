#!/usr/bin/env bash
# Builds the camera stand-in, the program and the tests, runs the tests under Mono and Xvfb, and
# closes with the line "N passed, N failed". Exits non-zero when the build or a test fails.
set -euo pipefail
cd "$(dirname "$0")/.."
make -C stubs/camera
dotnet build tests/OpenCVDemo2.Tests.vbproj -c Release
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
status=0
LD_LIBRARY_PATH=$PWD/stubs/camera xvfb-run --auto-servernum -s "-screen 0 1600x1200x24" \
    mono "$runner" tests/bin/Release/net48/OpenCVDemo2.Tests.dll -noshadow | tee tests/bin/results.txt || status=$?
summary=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*' tests/bin/results.txt || echo 'Total: 0, Errors: 1, Failed: 0')
read -r total errors failed <<<"$(echo "$summary" | tr -dc '0-9 ' | tr -s ' ')"
echo "$((total - failed)) passed, $((failed + errors)) failed"
[ "$status" -eq 0 ] && [ "$total" -gt 0 ]
