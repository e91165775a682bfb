# Réglages communs au démarrage (run.sh), aux tests (test.sh) et aux stand-ins (services.sh).
here_env=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
export ZENBENO_WEB_PORT=${ZENBENO_WEB_PORT:-8089}
# Le moteur de navigateur stand-in envoie ces hôtes à l'annuaire stand-in de cette machine.
export ZENBENO_HOSTS="www.pagesjaunes.fr=http://127.0.0.1:$ZENBENO_WEB_PORT maps.google.com=http://127.0.0.1:$ZENBENO_WEB_PORT"
export MONO_BROWSER_ENGINE=webkit
export MONO_IOMAP=all
# Navigateur par défaut (xdg-open) et Explorer.exe : commandes stand-in qui notent ce qu'on leur demande.
export BROWSER="$here_env/bin/navigateur"
export ZENBENO_PAGES=${ZENBENO_PAGES:-$HOME/.zenbeno-pages.log}
export PATH="$here_env/bin:$PATH"
# Le moteur de navigateur stand-in (mono-webkit.dll et HtmlAgilityPack.dll) est chargé par Mono depuis ce dossier.
export MONO_PATH="$here_env/mono-webkit/bin${MONO_PATH:+:$MONO_PATH}"
# Process.Start(url) : stand-in du shell Windows (stubs/shell), construit par services.sh.
if [ -f "$here_env/shell/libouvrir_url.so" ]; then
  export LD_PRELOAD="$here_env/shell/libouvrir_url.so${LD_PRELOAD:+:$LD_PRELOAD}"
fi
