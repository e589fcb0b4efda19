#!/bin/bash
# Puts the stand-ins beside a built digi2thw.exe (or the test assembly) in folder $1: the native
# stand-in for Windows' DLLs and THW's DLL, built with gcc, and the Mono config (dllmap) that maps
# every DLL name the Declares use onto it.  The Windows build does not use this.
set -e
out="$(cd "$1" && pwd)"
stubs="$(cd "$(dirname "$0")" && pwd)"
gcc -shared -fPIC -O2 -o "$out/libwinapi_stub.so" "$stubs/winapi_stub.c"
# Windows' cmd.exe and TQSL: small programs of their own
for tool in cmd tqsl; do
  dotnet build "$stubs/$tool/$tool.vbproj" -nologo -v q -o "$stubs/$tool/bin"
  cp "$stubs/$tool/bin/$tool.exe" "$out/$tool.exe"
done
shopt -s nullglob
for exe in "$out"/*.exe "$out"/*.dll; do
  case "$exe" in *xunit*|*Microsoft.*|*System.*|*/cmd.exe|*/tqsl.exe) continue ;; esac
  {
    echo '<configuration>'
    for dll in user32 user32.dll User32.dll USER32.DLL kernel32 kernel32.dll KERNEL32.DLL THWDLL.dll; do
      echo "  <dllmap dll=\"$dll\" target=\"$out/libwinapi_stub.so\"/>"
    done
    echo '</configuration>'
  } > "$exe.config"
done
