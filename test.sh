#!/usr/bin/env bash
# Builds every project of WatchDog.sln and runs every test assembly under Mono.
# Ends with one line "N passed, N failed"; exits non-zero when the build or a test fails.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build WatchDog.sln -c Release -nologo -v q || { echo "0 passed, 1 failed"; exit 1; }
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
passed=0; failed=0
for dll in $(ls -d */*Tests/bin/Release/net48/*Tests.dll 2>/dev/null); do
  out=$(mono "$runner" "$dll" -noshadow -noappdomain -parallel none 2>&1); echo "$out"
  line=$(echo "$out" | grep -E 'Total: [0-9]+' | tail -1)
  total=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/'); fail=$(echo "$line" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
  err=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
  if [ -z "$line" ]; then failed=$((failed+1)); continue; fi
  passed=$((passed+total-fail)); failed=$((failed+fail+err))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] && [ "$passed" -gt 0 ]
