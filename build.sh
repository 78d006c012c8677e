#!/usr/bin/env bash
# Builds every project of SyvoRix.sln, then runs the xunit tests under Mono.
# Prints the closing line "tests: N passed, N failed"; exits non-zero when the build or a test fails.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1

dotnet build SyvoRix.sln -nologo -v:q -clp:ErrorsOnly -m || { echo "build failed"; exit 1; }

packages="${NUGET_PACKAGES:-$HOME/.nuget/packages}"
console="$packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
mkdir -p out
# Each test run is a clean machine: its own empty home (HKCU, the documents folders) and Mono registry (HKLM).
rm -rf out/home out/registry && mkdir -p out/home out/registry
passed=0; failed=0; status=0
for dll in tests/CSharp/bin/Debug/SyvoRix.Tests.dll tests/VB/bin/Debug/SyvoRix.VbTests.dll; do
  [ -f "$dll" ] || continue
  xml="out/$(basename "$dll" .dll).xml"
  rm -f "$xml"
  # Mono finds the COM stand-ins' libole32.so (stubs/ole32) beside the tests. No test AppDomain: Mono's
  # unload of one can hang for good when it aborts the timer thread mid-sort (seen in CI). No parallel test
  # collections: Mono's WinForms hangs when two tests drive windows at once.
  # The runner's own exit code is kept: xvfb-run's teardown can end it with 1 of its own (under set -e, when its
  # X server or xauth fails at the end), which says nothing of the tests.
  rc="out/$(basename "$dll" .dll).rc"
  log="out/$(basename "$dll" .dll).log"
  for try in 1 2; do
    rm -f "$rc"
    env -u XDG_CONFIG_HOME -u XDG_DATA_HOME HOME="$PWD/out/home" MONO_REGISTRY_PATH="$PWD/out/registry" \
    LD_LIBRARY_PATH="$PWD/$(dirname "$dll")" timeout 1800 xvfb-run -a bash -c '"$@" 2>&1 | tee "'"$log"'"; echo ${PIPESTATUS[0]} > "'"$rc"'"' runner \
      mono "$console" "$dll" -noshadow -appdomains denied -parallel none -xml "$xml"
    code=$(cat "$rc" 2>/dev/null || echo "none")
    # At the runner's exit Mono 6.8 aborts its timer thread; caught in the middle of sorting its timers, the abort comes
    # out as an InvalidOperationException of that thread and the runner exits with 1, after it wrote all its results
    # (seen once in the runs here). That is the runtime's, not a test's: the results stand. Any other error there counts.
    after="$(sed -n '/=== TEST EXECUTION SUMMARY ===/,$p' "$log" 2>/dev/null)"
    if [ "$code" = 1 ] && [ -f "$xml" ] && grep -q 'Timer+Scheduler.RunSchedulerLoop' <<<"$after" \
      && ! grep -q 'FATAL' <<<"$after" && [ "$(grep -c 'Exception:' <<<"$after")" = 1 ] \
      && grep -q '^System\.InvalidOperationException: ' <<<"$after"; then
      echo "$dll: Mono's timer thread died at the runner's exit, after the results (see build.sh); the results stand"
      code=0
    fi
    # Mono 6.8 itself can die of a signal mid-run (a SIGSEGV in its reflection invoke, seen about once in ten
    # runs): that run has no results, and the assembly is run once more from a clean home.
    if [ "$try" = 1 ] && [ ! -f "$xml" ] && [ "$code" != "none" ] && [ "$code" -gt 128 ]; then
      echo "$dll: the Mono runtime died of signal $((code - 128)) before the results; running it once more"
      rm -rf out/home out/registry && mkdir -p out/home out/registry
      continue
    fi
    break
  done
  [ "$code" = 0 ] || { echo "$dll: the test runner exited with $code"; status=1; }
  # A result file cut short or without the counts fails the run; nothing of it is counted.
  if [ -f "$xml" ] && counts="$(python3 - "$xml" <<'PY'
import sys, xml.etree.ElementTree as ET
a = ET.parse(sys.argv[1]).getroot().find("assembly")
print(a.get("total"), a.get("failed"), a.get("errors"), a.get("skipped"))
PY
)" && [[ "$counts" =~ ^[0-9]+( [0-9]+){3}$ ]]; then
    read -r t f e s <<<"$counts"
    passed=$((passed + t - f - s)); failed=$((failed + f + e))
  else
    [ -f "$xml" ] && echo "$dll: its result file can't be read"
    status=1
  fi
done
echo "tests: $passed passed, $failed failed"
[ "$failed" -eq 0 ] && exit $status || exit 1
