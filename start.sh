#!/bin/bash
# Starts RemoteConnect under Mono with the stand-ins of stubs/, built when needed: ./start.sh [hdd|galratec]
set -e
ROOT=$(cd "$(dirname "$0")" && pwd)
APP="$ROOT/src/bin/Debug/net48"
if [ ! -f "$APP/RemoteConnect.exe" ] || [ -n "$(find "$ROOT/src" "$ROOT/stubs" \( -name '*.vb' -o -name '*.resx' -o -name '*.vbproj' \) -newer "$APP/RemoteConnect.exe")" ]; then
  dotnet build "$ROOT/src/RemoteConnect.vbproj" -v q -nologo
fi
. "$ROOT/stubs/env.sh"
mkdir -p "${XDG_DESKTOP_DIR:-$HOME/Desktop}"
cd "$APP"
exec mono RemoteConnect.exe "$@"
