#!/usr/bin/env bash
# Builds every part in All.sln for net48 and runs each test assembly under Mono with the xunit console runner.
# Prints "N passed, N failed" and exits non-zero when the build, or any test, fails.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
# A native crash ends at once instead of waiting for a debugger to print its stack.
export MONO_DEBUG=no-gdb-backtrace
dotnet build All.sln -v q -nologo || { echo "build failed"; echo "0 passed, 1 failed"; exit 1; }

RUNNER="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
passed=0; failed=0; errors=0
# Mono and the program keep their settings in the home folder (the file dialogs' last folder among them): the tests
# run in a home of their own, made afresh, with the Desktop folder that Mono's file dialogs fall back to.
TESTHOME=$(mktemp -d); mkdir -p "$TESTHOME/Desktop"; trap 'rm -rf "$TESTHOME"' EXIT
for dll in tests/*.Tests/bin/Debug/*.Tests.dll; do
  log=$(mktemp)
  # Tests that open windows need a display: run them under Xvfb. Mono's native graphics library now and then
  # aborts the whole process (a double free), and a busy machine may start Xvfb too late for the run: a run that ends
  # without its summary, or found no display, is run once more.
  for attempt in 1 2; do
    HOME=$TESTHOME XDG_CONFIG_HOME=$TESTHOME/.config XDG_DATA_HOME=$TESTHOME/.local/share \
      timeout 1500 xvfb-run -a mono "$RUNNER" "$dll" -noshadow -noappdomain 2>&1 | tee "$log"
    line=$(grep -E "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+" "$log" | tail -1)
    [ -n "$line" ] && ! grep -q "Could not open display" "$log" && break
  done
  if [ -z "$line" ]; then errors=$((errors + 1)); echo "no result from $dll"; continue; fi
  t=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$line")
  e=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$line")
  f=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$line")
  s=$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<<"$line")
  passed=$((passed + t - f - s)); failed=$((failed + f)); errors=$((errors + e))
  rm -f "$log"
done
echo "$passed passed, $((failed + errors)) failed"
[ "$failed" -eq 0 ] && [ "$errors" -eq 0 ]
