#!/usr/bin/env bash
# Runs a command with the stand-ins: the SQL server (sqlserver.sh), the album site and config server
# (webstub, used as the HTTP proxy), IEXPLORE.EXE on PATH and the UI font (fonts.conf); under Xvfb when
# there is no display. Build (and so restore) before: NuGet would use the proxy too.
#   bash stubs/run.sh COMMAND...     e.g. bash stubs/run.sh dotnet test --no-build tests/Tests.vbproj
# ALBUM_DIR (made when unset) holds the site's albums as USER/ALBUM/images; IE_LOG gets IE's addresses.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
bash "$here/sqlserver.sh"
dotnet build -nologo -v q "$here/webstub/WebStub.vbproj" >/dev/null
export ALBUM_DIR=${ALBUM_DIR:-$(mktemp -d)} IE_LOG=${IE_LOG:-$(mktemp)}
port=${WEBSTUB_PORT:-8089}
mono "$here/webstub/bin/Debug/net48/WebStub.exe" --port "$port" --albums "$ALBUM_DIR" --pagesize 3 >/dev/null &
webstub=$!
trap 'kill $webstub' EXIT
until (echo >/dev/tcp/127.0.0.1/$port) 2>/dev/null; do sleep 0.2; done
export http_proxy=http://127.0.0.1:$port PATH=$here:$PATH MONO_IOMAP=all FONTCONFIG_FILE=$here/fonts.conf
if [ -z "${DISPLAY:-}" ]; then set -- xvfb-run -a "$@"; fi
"$@"
