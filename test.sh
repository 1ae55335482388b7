#!/usr/bin/env bash
# Builds the program, the stand-ins, the example and the tests, then runs the VB tests under
# Mono and Xvfb with the native stand-in preloaded for the serial lines.
set -eo pipefail
cd "$(dirname "$0")"
dotnet build AFGArb.sln -nologo -v q
out=tests/AFGArb.Tests/bin/Debug/net48
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
log=$(mktemp)
xvfb-run -a -s "-screen 0 1280x1024x24" env LD_PRELOAD="$PWD/$out/libwinstub.so" \
  mono "$packages/xunit.runner.console/2.9.3/tools/net452/xunit.console.exe" "$out/AFGArb.Tests.dll" -parallel none "$@" | tee "$log"
summary=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' "$log" | tail -1)
read -r total errors failed skipped <<<"$(echo "$summary" | tr -dc '0-9 ' | tr -s ' ')"
echo "$((total - errors - failed - skipped)) passed, $((failed + errors)) failed, $skipped skipped"
[ "$((failed + errors))" = 0 ] && [ "$total" -gt 0 ]
