#!/usr/bin/env bash
# Starts The Image Collector under Mono the way a user runs it here: the stand-in web server
# (stubs/StubServer) as its HTTP proxy, the xdg-open stand-in first on PATH, MONO_IOMAP=all, on
# the current DISPLAY or on an Xvfb of its own. Build first (./test.sh or dotnet build).
# Arguments are handed to the program (e.g. nomutex, basicui, nopique, nopgo).
cd "$(dirname "$0")"
ROOT="$PWD"
PORT=${TIC_STUB_PORT:-8080}
if ! (exec 3<>/dev/tcp/127.0.0.1/$PORT) 2>/dev/null; then
  mono stubs/StubServer/bin/Debug/net48/StubServer.exe --port "$PORT" --data "${TIC_STUB_DATA:-$ROOT/stub-data}" \
    ${TIC_STUB_IMAGES:+--images "$TIC_STUB_IMAGES"} ${TIC_STUB_UPDATES:+--updates "$TIC_STUB_UPDATES"} &
  for _ in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/$PORT) 2>/dev/null && break; sleep 0.2; done
fi
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :99 -screen 0 1600x1000x24 >/dev/null 2>&1 &
  export DISPLAY=:99
  sleep 1
fi
cd TIC.Main/src/bin/Debug/net48
MONO_IOMAP=all http_proxy=http://127.0.0.1:$PORT PATH="$ROOT/stubs/XdgOpen/bin/Debug/net48:$PATH" exec mono TICMain.exe "$@"
