#!/bin/bash
# Builds digi2thw and starts it under Mono with the stand-ins of stubs/ (see README.md).
set -e
root="$(cd "$(dirname "$0")" && pwd)"
out="$root/src/bin/Debug/net48"
dotnet build "$root/src/digi2thw.vbproj" -nologo -v q
"$root/stubs/prepare.sh" "$out"
export LANG=ja_JP.UTF-8 MONO_IOMAP=all ComSpec="$out/cmd.exe"
# eQSL, ClubLog, HRDLOG and QRZ cannot be reached here: their stand-in (stubs/logbooks) is the proxy,
# and its CA is trusted through the Mono store under XDG_CONFIG_HOME
export DIGI2THW_LOGBOOKS_PORT="${DIGI2THW_LOGBOOKS_PORT:-52080}" XDG_CONFIG_HOME="$out/config"
export http_proxy=http://127.0.0.1:$DIGI2THW_LOGBOOKS_PORT https_proxy=http://127.0.0.1:$DIGI2THW_LOGBOOKS_PORT no_proxy=
export FONTCONFIG_FILE="$root/stubs/fonts.conf"
export DIGI2THW_DESKTOP="${DIGI2THW_DESKTOP:-$out/desktop.txt}"
export DIGI2THW_THW_RECORD="${DIGI2THW_THW_RECORD:-$out/thw_record.txt}"
export DIGI2THW_SETTIME_FILE="${DIGI2THW_SETTIME_FILE:-$out/settime.txt}"
touch "$DIGI2THW_DESKTOP"
if [ -z "$DISPLAY" ]; then
  Xvfb :99 -screen 0 1024x768x24 >/dev/null 2>&1 &
  export DISPLAY=:99
  sleep 1
fi
mono "$out/logbooks.exe" &
logbooks=$!
trap 'kill $logbooks' EXIT
mono "$out/digi2thw.exe" "$@"
