#!/usr/bin/env bash
# Builds every part into out/ and runs every test project under Mono (and Xvfb when there is no display).
# Ends with "N passed, N failed" over all test projects; exits non-zero when a build or a test fails.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
export DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1

# What ships, in build order (002 stays out, see README).
projects=(
  stubs/Office/Office.csproj
  001_DocumentCreationUsingMSAccess/src/DocumentCreationUsingMSAccess.vbproj
  003_ExcelTemplateDesigner/src/ExcelTemplateDesigner.csproj
  005_PowerPointTemplateDesigner/src/PowerPointTemplateDesigner.csproj
  007_WordTemplateDesigner/src/WordTemplateDesigner.csproj
  004_OutlookTemplateDesigner/src/OutlookTemplateDesigner.csproj
  006_SetupCustomAction/src/SetupCustomAction.csproj
  examples/SetupHost/SetupHost.csproj
  examples/AccessHost/AccessHost.vbproj
)
tests=(
  001_DocumentCreationUsingMSAccess/tests/DocumentCreationUsingMSAccess.Tests.vbproj
  003_ExcelTemplateDesigner/tests/ExcelTemplateDesigner.Tests.csproj
  004_OutlookTemplateDesigner/tests/OutlookTemplateDesigner.Tests.csproj
  005_PowerPointTemplateDesigner/tests/PowerPointTemplateDesigner.Tests.csproj
  006_SetupCustomAction/tests/SetupCustomAction.Tests.csproj
  007_WordTemplateDesigner/tests/WordTemplateDesigner.Tests.csproj
)

for p in "${projects[@]}" "${tests[@]}"; do
  dotnet build "$p" -nologo -v:q -clp:ErrorsOnly || { echo "build failed: $p"; exit 1; }
done

# The tests write preferences, licence and demo folders under a home of their own.
test_home=$(mktemp -d)
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
if [ -z "${DISPLAY:-}" ]; then xvfb="xvfb-run -a"; else xvfb=""; fi
passed=0; failed=0; status=0
for t in "${tests[@]}"; do
  dir=$(dirname "$t")/bin/Debug
  dll="$dir/$(basename "$t" .csproj).dll"; [ -f "$dll" ] || dll="$dir/$(basename "$t" .vbproj).dll"
  out=$(HOME=$test_home timeout 1200 $xvfb mono "$runner" "$dll" -noappdomain -parallel none 2>&1); rc=$?
  echo "$out"
  line=$(echo "$out" | grep -E 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+' | tail -1)
  if [ -z "$line" ]; then status=1; failed=$((failed + 1)); continue; fi
  total=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/')
  errs=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
  fails=$(echo "$line" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
  skips=$(echo "$line" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
  passed=$((passed + total - fails - skips)); failed=$((failed + fails + errs))
  [ $rc -eq 0 ] || status=1
done
rm -rf "$test_home"
echo "$passed passed, $failed failed"
[ $failed -eq 0 ] || status=1
exit $status
