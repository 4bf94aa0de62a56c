#!/usr/bin/env bash
# Builds the program, the stand-ins and the tests, and runs every test under Mono on $DISPLAY
# (Xvfb's), with Mono's config bridged for ptys. Ends with "N passed, N failed".
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
dotnet build "$root/tests/Tests.vbproj" -v q -nologo
bin="$root/tests/bin/Debug/net48"
cp "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/"* "$bin/"
export MONO_CONFIG="$bin/mono.config" MONO_IOMAP=all
sed '0,/<dllmap dll="MonoPosixHelper"/s||<dllmap dll="MonoPosixHelper" os="!windows"><dllentry dll="libc.so.6" name="set_signal" target="abs"/></dllmap>\n&|' /etc/mono/config > "$MONO_CONFIG"
rm -f "$bin/results.xml"
mono "$bin/xunit.console.exe" "$bin/Tests.dll" -noappdomain -parallel none -xml "$bin/results.xml" "$@" && status=0 || status=$?
passed=$(grep -o 'passed="[0-9]*"' "$bin/results.xml" | head -1 | tr -dc 0-9)
failed=$(grep -o 'failed="[0-9]*"' "$bin/results.xml" | head -1 | tr -dc 0-9)
echo "${passed:-0} passed, ${failed:-0} failed"
exit $status
