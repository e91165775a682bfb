#!/usr/bin/env bash
# Construit tout et lance les tests de ZENBENO sous Mono et Xvfb (en root : voir README).
set -e
cd "$(dirname "$0")"
bash build.sh --tests
bash stubs/services.sh
. stubs/env.sh
# Dossier utilisateur neuf : Zenbeno_data, réglages (registre Mono) et pages ouvertes des tests.
export HOME=$(mktemp -d)
export ZENBENO_PAGES="$HOME/pages.log"
Xvfb :78 -screen 0 2560x1600x24 -nolisten tcp >/dev/null 2>&1 &
xvfb=$!
trap 'kill $xvfb 2>/dev/null' EXIT
export DISPLAY=:78
sleep 1
mono --debug tests/ZENBENO.Tests/bin/Debug/ZENBENO.Tests.exe "$@"
