#!/usr/bin/env bash
# Stops what start.sh started (the site's fastcgi servers, nginx, the loopback mail server, the account server stand-in and MariaDB).
cd "$(dirname "$0")"
[ -f .run/nginx.pid ] && nginx -c "$PWD/.run/nginx.conf" -s stop 2>/dev/null
pkill -f "fastcgi-mono-server4.exe" 2>/dev/null
pkill -f "smtpd -n -c DebuggingServer 127.0.0.1:2525" 2>/dev/null
pkill -f "AccountServer/bin/AccountServer.exe" 2>/dev/null
service mariadb stop >/dev/null 2>&1
exit 0
