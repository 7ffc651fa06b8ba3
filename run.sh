#!/usr/bin/env bash
# Starts MovieLibrary with what it needs from stubs/: the update-server stand-in on 127.0.0.1 as
# the program's http and https proxy (with a certificate for the update host, made here and
# trusted by Mono), MONO_IOMAP=all, and xchm as the help viewer. Build first with `make build`.
# Arguments are handed to the program (/D database, /K kind).
set -e
top=$(cd "$(dirname "$0")" && pwd)
exe="$top/src/bin/Debug/net48"
port=${UPDATE_PORT:-8079}
host=www.cyvetec.com
state="$HOME/.movielibrary-update"
mkdir -p "$state"
if [ ! -f "$state/server.pfx" ]; then
  openssl req -x509 -newkey rsa:2048 -nodes -days 365 -subj "/CN=$host" -addext "subjectAltName=DNS:$host" \
    -keyout "$state/key.pem" -out "$state/cert.pem" 2>/dev/null
  openssl pkcs12 -export -in "$state/cert.pem" -inkey "$state/key.pem" -out "$state/server.pfx" -passout pass: \
    -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1
  cert-sync --user "$state/cert.pem" >/dev/null
fi
mono "$top/stubs/update-server/bin/Debug/net48/UpdateServer.exe" "$port" "$top/stubs/update-server/data" "$state/server.pfx" \
  > "$state/server.log" 2>&1 &
server=$!
trap 'kill $server 2>/dev/null' EXIT
export MONO_IOMAP=all MONO_HELP_VIEWER=xchm http_proxy="http://127.0.0.1:$port" https_proxy="http://127.0.0.1:$port"
cd "$exe"
mono MovieLibrary.exe "$@"
