#!/usr/bin/env bash
# Runs the viewer against the stub server: starts the server, points the viewer at it as its
# HTTP proxy, and stops the server when the viewer exits. Both programs must be built first.
# Usage: stubs/start.sh [PORT] [viewer arguments...]   (PORT defaults to 8765)
set -u
here="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
port=8765
if [[ "${1:-}" =~ ^[0-9]+$ ]]; then port="$1"; shift; fi

"$here/server.sh" start "$port" || exit 1
trap '"$here/server.sh" stop "$port"' EXIT

export http_proxy="http://127.0.0.1:$port"
unset no_proxy NO_PROXY
viewer="$here/../src/bin/Debug/net48/kjmap3.exe"
if [ -z "${DISPLAY:-}" ]; then
    xvfb-run -a mono "$viewer" "$@"
else
    mono "$viewer" "$@"
fi
