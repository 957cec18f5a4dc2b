#!/usr/bin/env bash
# Starts (in the background) or stops the stub server that stands in for the viewer's outside servers.
# Usage: stubs/server.sh start|stop [PORT]   (PORT defaults to 8765; data from stubs/data)
set -u
here="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
port="${2:-8765}"
run="${TMPDIR:-/tmp}/kjmap3-stub-$port"

case "${1:-}" in
start)
    if [ -f "$run.pid" ] && kill -0 "$(cat "$run.pid")" 2>/dev/null; then
        echo "stub server already running on port $port (pid $(cat "$run.pid"))"
        exit 0
    fi
    mono "$here/server/bin/Debug/net48/StubServer.exe" "$port" "$here/data" >"$run.log" 2>&1 &
    echo $! >"$run.pid"
    for _ in $(seq 1 100); do
        if curl -s -f --noproxy '*' -o /dev/null "http://127.0.0.1:$port/dataversion.txt"; then
            echo "stub server on port $port (pid $(cat "$run.pid"), log $run.log)"
            exit 0
        fi
        if ! kill -0 "$(cat "$run.pid")" 2>/dev/null; then break; fi
        sleep 0.2
    done
    echo "stub server did not start on port $port:" >&2
    cat "$run.log" >&2
    kill "$(cat "$run.pid")" 2>/dev/null
    rm -f "$run.pid"
    exit 1
    ;;
stop)
    if [ -f "$run.pid" ]; then
        pid="$(cat "$run.pid")"
        kill "$pid" 2>/dev/null
        for _ in $(seq 1 50); do kill -0 "$pid" 2>/dev/null || break; sleep 0.1; done
        rm -f "$run.pid"
        echo "stub server on port $port stopped"
    fi
    ;;
*)
    echo "usage: $0 start|stop [PORT]" >&2
    exit 2
    ;;
esac
