#!/usr/bin/env bash
# Démarre ZENBENO sous Mono avec tous ses stand-ins (en root : voir README).
set -e
cd "$(dirname "$0")"
bash build.sh
bash stubs/services.sh
. stubs/env.sh
if [ -z "$DISPLAY" ]; then
  Xvfb :77 -screen 0 2560x1600x24 -nolisten tcp >/dev/null 2>&1 &
  export DISPLAY=:77
  sleep 1
fi
exec mono src/bin/Debug/ZENBENO.exe
