#!/bin/bash
# Puts the stand-ins beside a built digi2thw.exe (or the test assembly) in folder $1: the native
# stand-in for Windows' DLLs and THW's DLL, built with gcc, and the Mono config (dllmap) that maps
# every DLL name the Declares use onto it; the programs standing in for cmd.exe, TQSL and the
# internet logbooks, and the logbooks' certificate.  The Windows build does not use this.
set -e
out="$(cd "$1" && pwd)"
stubs="$(cd "$(dirname "$0")" && pwd)"
gcc -shared -fPIC -O2 -o "$out/libwinapi_stub.so" "$stubs/winapi_stub.c"
# Windows' cmd.exe, TQSL and the internet logbooks: small programs of their own
for tool in cmd tqsl logbooks; do
  dotnet build "$stubs/$tool/$tool.vbproj" -nologo -v q -o "$stubs/$tool/bin"
  cp "$stubs/$tool/bin/$tool.exe" "$out/$tool.exe"
done
# The logbooks stand-in's TLS certificate, signed by a local CA that only the program's own runs
# trust: cert-sync puts it in the Mono store under $out/config, the XDG_CONFIG_HOME of start.sh
# and test.sh.  OpenSSL 3's default PKCS#12 encryption cannot be imported by Mono.
if [ ! -f "$out/logbooks.p12" ]; then
  tmp="$(mktemp -d)"
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=digi2thw logbooks stand-in CA" \
    -keyout "$tmp/ca.key" -out "$out/ca.crt" 2>/dev/null
  openssl req -newkey rsa:2048 -nodes -subj "/CN=digi2thw logbooks stand-in" \
    -keyout "$tmp/server.key" -out "$tmp/server.csr" 2>/dev/null
  echo "subjectAltName=DNS:clublog.org,DNS:www.eqsl.cc,DNS:robot.hrdlog.net,DNS:logbook.qrz.com" > "$tmp/san"
  openssl x509 -req -in "$tmp/server.csr" -CA "$out/ca.crt" -CAkey "$tmp/ca.key" -set_serial 1 \
    -days 3650 -extfile "$tmp/san" -out "$tmp/server.crt" 2>/dev/null
  openssl pkcs12 -export -in "$tmp/server.crt" -inkey "$tmp/server.key" -passout pass:logbooks \
    -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1 -out "$out/logbooks.p12"
  XDG_CONFIG_HOME="$out/config" cert-sync --quiet --user "$out/ca.crt"
  rm -rf "$tmp"
fi
shopt -s nullglob
for exe in "$out"/*.exe "$out"/*.dll; do
  case "$exe" in *xunit*|*Microsoft.*|*System.*|*/cmd.exe|*/tqsl.exe|*/logbooks.exe) continue ;; esac
  {
    echo '<configuration>'
    for dll in user32 user32.dll User32.dll USER32.DLL kernel32 kernel32.dll KERNEL32.DLL THWDLL.dll; do
      echo "  <dllmap dll=\"$dll\" target=\"$out/libwinapi_stub.so\"/>"
    done
    # Mono keeps a connection taken until its response is closed, which Form13 never does: more
    # than the default two, so that its third request does not wait for ever
    echo '  <system.net><connectionManagement><add address="*" maxconnection="64"/></connectionManagement></system.net>'
    echo '</configuration>'
  } > "$exe.config"
done
