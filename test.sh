#!/bin/bash
# Builds everything, lays out the deployment folder deploy/ and runs all tests.
# The last line is "N passed, N failed".
set -e
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build -c Release -v q -nologo examples/Host/Host.vbproj
dotnet build -c Release -v q -nologo 001_LanreBex/src/LanreBex.vbproj

# deploy/: the host and the add-in with its contract, languages and images; the tool in Tools/,
# its libraries beside the add-in; the native stand-ins of user32/kernel32.
rm -rf deploy && mkdir -p deploy/Tools deploy/Languages
cp -r examples/Host/bin/Release/. deploy/
cp 001_LanreBex/src/bin/Release/LanreBex.dll deploy/Tools/
for f in 001_LanreBex/src/bin/Release/*.dll; do
  [ "$(basename "$f")" = LanreBex.dll ] || cp -n "$f" deploy/
done
cp 001_LanreBex/src/bin/Release/Languages/*.xml deploy/Languages/
gcc -shared -fPIC -o deploy/libuser32.so stubs/native/win32.c
cp deploy/libuser32.so deploy/libkernel32.so
cp deploy/libuser32.so deploy/Tools/   # Mono looks for the tool's user32 imports beside the tool
cp stubs/*.xml deploy/ 2>/dev/null || true
set +e

# Tests: each test assembly runs in a copy of deploy/ with the xunit console runner beside it,
# since the code reads My.Application.Info.DirectoryPath (the entry assembly's folder).
passed=0; failed=0
for proj in tests/*/*.vbproj; do
  name=$(basename "$proj" .vbproj)
  dotnet build -c Release -v q -nologo "$proj" || { failed=$((failed+1)); continue; }
  out=$(dirname "$proj")/bin/Release
  cp -rn deploy/. "$out/"
  runner=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48)
  cp -n "$runner"/* "$out/"
  rm -f "$out/results.xml"
  (cd "$out" && timeout 900 xvfb-run -a mono xunit.console.exe "$name.dll" -noshadow -nologo -xml results.xml) | tee /tmp/$name.log
  p=$(grep -o 'passed="[0-9]*"' "$out/results.xml" | head -1 | grep -o '[0-9]*')
  f=$(grep -o 'failed="[0-9]*"' "$out/results.xml" | head -1 | grep -o '[0-9]*')
  passed=$((passed+${p:-0})); failed=$((failed+${f:-1}))
done
echo "$passed passed, $failed failed"
[ "$failed" = 0 ]
