#!/bin/bash
# Builds digi2thw and its tests, puts the stand-ins beside them and runs the tests under Mono
# (in Xvfb when there is no display).  Ends with "N passed, N failed".
set -e
root="$(cd "$(dirname "$0")" && pwd)"
out="$root/tests/digi2thw.Tests/bin/Debug/net48"
dotnet build "$root/tests/digi2thw.Tests/digi2thw.Tests.vbproj" -nologo -v q
"$root/stubs/prepare.sh" "$out"
export LANG=ja_JP.UTF-8 MONO_IOMAP=all ComSpec="$out/cmd.exe"
# eQSL, ClubLog, HRDLOG and QRZ cannot be reached here: their stand-in (stubs/logbooks) is the proxy,
# and its CA is trusted through the Mono store under XDG_CONFIG_HOME
export DIGI2THW_LOGBOOKS_PORT="${DIGI2THW_LOGBOOKS_PORT:-52080}" XDG_CONFIG_HOME="$out/config"
export http_proxy=http://127.0.0.1:$DIGI2THW_LOGBOOKS_PORT https_proxy=http://127.0.0.1:$DIGI2THW_LOGBOOKS_PORT no_proxy=
runner=$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
run=(mono "$runner" "$out/digi2thw.Tests.dll" -noappdomain -parallel none)
[ -z "$DISPLAY" ] && run=(xvfb-run -a -s "-screen 0 1024x768x24" "${run[@]}")
export DIGI2THW_LOGBOOKS_RECORD="$out/logbooks_record.txt"
rm -f "$DIGI2THW_LOGBOOKS_RECORD"
mono "$out/logbooks.exe" &
logbooks=$!
set +e
"${run[@]}" | tee /tmp/digi2thw-tests.log
status=${PIPESTATUS[0]}
kill $logbooks
summary=$(grep -E "Total: [0-9]+" /tmp/digi2thw-tests.log | tail -1)
total=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$summary")
failed=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$summary")
errors=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$summary")
echo "$((${total:-0} - ${failed:-0})) passed, $((${failed:-0} + ${errors:-0})) failed"
exit $status
