#!/usr/bin/env bash
# Démarre les stand-ins dont ZENBENO a besoin sur cette machine (idempotent) :
#  - serveur MySQL de l'éditeur : MariaDB local, db.zenbeno.example pointé sur 127.0.0.1 ;
#  - ouverture des adresses par Process.Start (stubs/shell, chargé par LD_PRELOAD) ;
#  - pilote ODBC « Microsoft Text Driver (*.txt; *.csv) » (stubs/textdriver) ;
#  - annuaire web et page de carte (stubs/webstub) sur 127.0.0.1:$ZENBENO_WEB_PORT.
# À lancer en root (il écrit /etc/hosts, /etc/mysql et /etc/odbcinst.ini).
set -e
here=$(cd "$(dirname "$0")" && pwd)
. "$here/env.sh"

grep -q "db.zenbeno.example" /etc/hosts || echo "127.0.0.1 db.zenbeno.example" >> /etc/hosts

cp "$here/db/zenbeno.cnf" /etc/mysql/mariadb.conf.d/90-zenbeno.cnf
if ! mariadb-admin ping >/dev/null 2>&1; then
  [ -d /var/lib/mysql/mysql ] || mariadb-install-db --user=mysql >/dev/null
  mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
  (mysqld_safe >/dev/null 2>&1 &)
  for i in $(seq 60); do mariadb-admin ping >/dev/null 2>&1 && break; sleep 1; done
fi
mariadb < "$here/db/setup.sql"
mariadb zenbeno_db < "$here/../src/zenbeno_db.sql"
mariadb zenbeno_db < "$here/db/seed.sql"

gcc -shared -fPIC -O2 -o "$here/shell/libouvrir_url.so" "$here/shell/ouvrir_url.c" -ldl

[ -f "$here/textdriver/libzbtext.so" ] && odbcinst -q -d -n "Microsoft Text Driver (*.txt; *.csv)" | grep -qF "$here/textdriver/libzbtext.so" \
  || bash "$here/textdriver/install.sh" >/dev/null

if ! (exec 3<>"/dev/tcp/127.0.0.1/$ZENBENO_WEB_PORT") 2>/dev/null; then
  [ -f "$here/webstub/bin/webstub.exe" ] || dotnet build "$here/webstub/webstub.vbproj" -c Release -o "$here/webstub/bin" >/dev/null
  (cd "$here/webstub/bin" && nohup mono webstub.exe >webstub.log 2>&1 &)
  for i in $(seq 30); do (exec 3<>"/dev/tcp/127.0.0.1/$ZENBENO_WEB_PORT") 2>/dev/null && break; sleep 1; done
fi
