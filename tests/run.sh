#!/usr/bin/env bash
# Builds the program, the stub server and the tests, starts the stub server on loopback, runs all
# tests under Xvfb and Mono with the stub server as HTTP proxy, stops the server.
# Usage: bash tests/run.sh [xunit options, e.g. -class kjmap3.Tests.StartTests]
set -u
root="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
port="${KJMAP_TEST_PORT:-8765}"
cd "$root" || exit 1
dotnet build stubs/server/StubServer.vbproj -nologo -v q || exit 1
dotnet build tests/kjmap3.Tests.vbproj -nologo -v q || exit 1
bash stubs/server.sh start "$port" || exit 1
trap 'bash "$root/stubs/server.sh" stop "$port"' EXIT
runner="$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)"
# A fresh home: a first start with no data folder, default settings, no tile cache.
export HOME="$(mktemp -d)"
mkdir -p "$HOME/Desktop" "$HOME/Pictures"
export http_proxy="http://127.0.0.1:$port"
unset no_proxy NO_PROXY
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" tests/bin/Debug/net48/kjmap3.Tests.dll -parallel none "$@"
