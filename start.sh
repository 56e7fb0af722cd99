#!/usr/bin/env bash
# Starts the store locator site: ./start.sh (single-company mode, http://127.0.0.1:8080/)
# or ./start.sh hosted (hosted mode on its own database, http://127.0.0.1:8081/).
# Installs what is missing, builds, starts MariaDB, the loopback mail server, fastcgi-mono-server4 and nginx.
# It can be run again without harm; ./stop.sh stops everything it started.
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD
RUN=$ROOT/.run
SITE=$ROOT/002_StoreLocatorAdminV2/src
DB=$ROOT/002_StoreLocatorAdminV2/db
MODE=${1:-single}
mkdir -p "$RUN"

need=""
for pair in mono:mono-complete fastcgi-mono-server4:mono-fastcgi-server4 nginx:nginx-light mariadb:mariadb-server; do
  command -v "${pair%%:*}" >/dev/null || need="$need ${pair#*:}"
done
[ -e /usr/lib/x86_64-linux-gnu/odbc/libmaodbc.so ] || need="$need odbc-mariadb unixodbc"
[ -x /usr/bin/python3 ] || need="$need python3"
if [ -n "$need" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null
fi

dotnet build "$SITE/StoreLocatorAdminV2.vbproj" -nologo -v q

# The database: created and loaded only where its tables are absent.
if ! mariadb-admin ping --silent 2>/dev/null; then
  service mariadb start >/dev/null
fi
load() { # database, extra files
  local name=$1; shift
  if ! mariadb -uroot "$name" -e "SELECT 1 FROM USER_TABLE LIMIT 1" >/dev/null 2>&1; then
    mariadb -uroot < "$DB/create.sql"
    cat "$DB/schema.sql" "$DB/seed.sql" "$@" | mariadb -uroot "$name"
  fi
}
if [ "$MODE" = hosted ]; then load storelocator_live "$DB/hosted.sql"; else load storelocator; fi

# Loopback mail server: each message it receives is appended to .run/mail.log.
if ! pgrep -f "smtpd -n -c DebuggingServer 127.0.0.1:2525" >/dev/null; then
  nohup /usr/bin/python3 -W ignore -u -m smtpd -n -c DebuggingServer 127.0.0.1:2525 >>"$RUN/mail.log" 2>&1 &
fi

# Stand-in for the vendor's account server (stubs/AccountServer, evtadordesktop.aspx posts accounts to it):
# each account it takes is appended to .run/accounts.log.
dotnet build stubs/AccountServer/AccountServer.vbproj -nologo -v q
if ! pgrep -f "AccountServer/bin/AccountServer.exe" >/dev/null; then
  nohup mono stubs/AccountServer/bin/AccountServer.exe .run/accounts.log >>"$RUN/accountserver.log" 2>&1 &
fi

# The hosted site runs from a copy of the web root whose web.config selects hosted mode and its database.
if [ "$MODE" = hosted ]; then
  WEBROOT=$RUN/hosted PORT=8081 FCGI=9001
  rm -rf "$WEBROOT"; cp -r "$SITE" "$WEBROOT"; rm -rf "$WEBROOT/obj"
  sed -i 's/"strLive" value="False"/"strLive" value="True"/; s/Database=storelocator;/Database=storelocator_live;/g; s#127.0.0.1:8080/script/#127.0.0.1:8081/script/#' "$WEBROOT/web.config"
else
  WEBROOT=$SITE PORT=8080 FCGI=9000
fi

pkill -f "fastcgi-mono-server4.exe.*tcp:127.0.0.1:$FCGI" 2>/dev/null && sleep 1 || true
(cd "$WEBROOT" && MONO_IOMAP=all nohup fastcgi-mono-server4 /applications=/:"$WEBROOT"/ /socket=tcp:127.0.0.1:$FCGI >"$RUN/fastcgi-$MODE.log" 2>&1 &)

cat > "$RUN/nginx.conf" <<EOF
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events {}
http {
  access_log $RUN/nginx-access.log;
  client_body_temp_path $RUN; fastcgi_temp_path $RUN; proxy_temp_path $RUN;
  client_max_body_size 20m;
  server { listen 127.0.0.1:8080; root $SITE; location / { fastcgi_pass 127.0.0.1:9000; include /etc/nginx/fastcgi_params; fastcgi_param PATH_INFO ""; fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name; } }
  server { listen 127.0.0.1:8081; root $RUN/hosted; location / { fastcgi_pass 127.0.0.1:9001; include /etc/nginx/fastcgi_params; fastcgi_param PATH_INFO ""; fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name; } }
}
EOF
if [ -f "$RUN/nginx.pid" ] && kill -0 "$(cat "$RUN/nginx.pid")" 2>/dev/null; then
  nginx -c "$RUN/nginx.conf" -s reload
else
  nginx -c "$RUN/nginx.conf"
fi

for i in $(seq 60); do
  curl -s -o /dev/null -f "http://127.0.0.1:$PORT/default.aspx" && break
  sleep 2
done
echo "Store locator ($MODE mode): http://127.0.0.1:$PORT/default.aspx"
