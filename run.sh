#!/usr/bin/env bash
# ./run.sh start : builds the site and the web server fix, then serves the site on 127.0.0.1:$SAMM_PORT (8080).
# ./run.sh test  : builds, starts the site in the background on a fresh database, runs the tests, stops it.
set -eu
cd "$(dirname "$0")"
PORT="${SAMM_PORT:-8080}"

build() {
  dotnet build src/stubs/xsp/xsp4tls.vbproj -nologo -v q
  mono src/stubs/xsp/bin/xsp4tls.exe
  dotnet build src/sammweb.vbproj -nologo -v q
}

serve() {
  MONO_PATH=src/stubs/xsp/bin exec mono src/stubs/xsp/bin/xsp4.exe --address 127.0.0.1 --port "$PORT" \
    --root src --applications "/:$PWD/src" --nonstop
}

case "${1:-start}" in
  start)
    build
    serve
    ;;
  test)
    build
    dotnet build tests -nologo -v q
    rm -f src/App_Data/samm.db
    serve > /tmp/samm_xsp.log 2>&1 &
    server=$!
    trap 'kill $server 2>/dev/null || true' EXIT
    for _ in $(seq 1 60); do
      curl -s -o /dev/null "http://127.0.0.1:$PORT/stubs/ingresar.aspx" && break
      sleep 1
    done
    SAMM_PORT="$PORT" dotnet test tests --no-build -nologo
    ;;
  *)
    echo "usage: $0 start|test" >&2
    exit 2
    ;;
esac
