#!/usr/bin/env bash
# Builds every project and runs every test assembly; ends with "N passed, N failed".
set -u
cd "$(dirname "$0")"

if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! command -v socat >/dev/null; then
  apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete xvfb socat fonts-wqy-microhei || exit 1
fi

for project in 001_HAT553/src/HAT553.vbproj 001_HAT553/example/HAT553.Example.vbproj 001_HAT553/tests/HAT553.Tests.vbproj \
  002_HAT530P/src/HAT530P.vbproj stubs/HAT530P_Device/HAT530P_Device.vbproj 002_HAT530P/tests/HAT530P.Tests.vbproj; do
  dotnet build "$project" -nologo -v q || exit 1
done

runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
passed=0 failed=0
run_tests() { # run_tests DLL MONO…: runs one test assembly under xvfb-run with MONO…, adds up its counts
  local dll=$1; shift
  local out summary
  out=$(xvfb-run -a "$@" "$runner" "$dll" 2>&1)
  echo "$out"
  summary=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' <<<"$out" | tail -n 1)
  if [ -z "$summary" ]; then
    echo "$dll: did not run"; failed=$((failed + 1)); return
  fi
  read -r total errors fails skipped <<<"$(tr -dc '0-9 ' <<<"$summary" | tr -s ' ')"
  passed=$((passed + total - errors - fails - skipped))
  failed=$((failed + errors + fails))
}
run_tests 001_HAT553/tests/bin/Debug/net48/HAT553.Tests.dll mono
# against the stand-in controller, on a pseudo-terminal that Mono's SerialPort opens through pty-mono.sh
run_tests 002_HAT530P/tests/bin/Debug/net48/HAT530P.Tests.dll bash stubs/pty-mono.sh

echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] && [ "$passed" -gt 0 ]
