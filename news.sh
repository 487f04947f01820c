#!/usr/bin/env bash
# Runs the News site on this machine.
#   bash news.sh start   installs what is missing, starts MariaDB (creating the database when it is
#                        not there), builds, starts the SMTP server, the site and nginx
#   bash news.sh stop    stops what start started
#   bash news.sh test    builds, starts the site on a fresh database, runs tests/, stops
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD
SITE=$ROOT/News.Web
RUN=$ROOT/.run
ADDRESS=http://localhost:8080/Default.aspx

install() {
  local need=()
  command -v mono >/dev/null || need+=(mono-devel)
  command -v fastcgi-mono-server4 >/dev/null || need+=(mono-fastcgi-server4)
  command -v nginx >/dev/null || need+=(nginx-light)
  command -v mysqld_safe >/dev/null || need+=(mariadb-server)
  if [ ${#need[@]} -gt 0 ]; then
    apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q "${need[@]}"
  fi
}

wait_for() { # command... : tries for a minute
  for _ in $(seq 120); do "$@" >/dev/null 2>&1 && return 0; sleep 0.5; done
  echo "news.sh: gave up waiting for: $*" >&2; return 1
}

database() { # [fresh]
  if ! mariadb -e 'SELECT 1' >/dev/null 2>&1; then
    mysqld_safe >/dev/null 2>&1 &
    touch "$RUN/mariadb.started"
    wait_for mariadb -e 'SELECT 1'
  fi
  [ "${1:-}" = fresh ] && mariadb -e 'DROP DATABASE IF EXISTS news'
  if ! mariadb -e 'USE news' >/dev/null 2>&1; then
    mariadb -e "CREATE DATABASE news; CREATE USER IF NOT EXISTS news@'127.0.0.1' IDENTIFIED BY 'news';
      GRANT ALL ON news.* TO news@'127.0.0.1'"
    mariadb news < News.Data/Schema.sql
  fi
}

empty_log() { echo '<messages></messages>' > "$SITE/Logs/Log.xml.resources"; }

build() {
  dotnet build "$SITE/News.vbproj" -nologo -v q -clp:ErrorsOnly
}

start() { # [fresh]
  mkdir -p "$RUN"
  stop_site
  install
  database "${1:-}"
  build
  [ "${1:-}" = fresh ] && empty_log
  python3 -u -W ignore -m smtpd -n -c DebuggingServer 127.0.0.1:25 > "$RUN/smtp.log" 2>&1 &
  echo $! > "$RUN/smtp.pid"
  fastcgi-mono-server4 /applications=/:"$SITE" /socket=tcp:127.0.0.1:9000 > "$RUN/fastcgi.log" 2>&1 &
  echo $! > "$RUN/fastcgi.pid"
  cat > "$RUN/nginx.conf" <<EOF
pid $RUN/nginx.pid;
error_log $RUN/nginx.log;
events {}
http {
  access_log off;
  client_body_temp_path $RUN;
  server {
    listen 127.0.0.1:8080;
    root $SITE;
    location = / { return 302 /Default.aspx; }
    location / {
      fastcgi_pass 127.0.0.1:9000;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
EOF
  nginx -c "$RUN/nginx.conf"
  wait_for python3 -c 'import socket; socket.create_connection(("127.0.0.1", 25))'
  # The first request compiles the pages.
  wait_for curl -sf -m 120 -o /dev/null "$ADDRESS"
  echo "News is running at $ADDRESS"
}

stop_site() {
  [ -f "$RUN/nginx.pid" ] && nginx -c "$RUN/nginx.conf" -s quit 2>/dev/null || true
  for name in fastcgi smtp; do
    [ -f "$RUN/$name.pid" ] && kill "$(cat "$RUN/$name.pid")" 2>/dev/null || true
    rm -f "$RUN/$name.pid"
  done
}

stop() {
  stop_site
  if [ -f "$RUN/mariadb.started" ]; then
    mariadb-admin shutdown 2>/dev/null || true
    rm -f "$RUN/mariadb.started"
  fi
}

case "${1:-}" in
  start) start ;;
  stop) stop ;;
  test)
    trap 'stop; empty_log' EXIT
    start fresh
    NEWS_SMTP_LOG=$RUN/smtp.log dotnet test "$ROOT/tests/NewsTests.vbproj" -nologo
    ;;
  *) echo "usage: bash news.sh start|stop|test" >&2; exit 2 ;;
esac
