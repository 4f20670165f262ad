#!/usr/bin/env bash
# Builds and serves the site: PostgreSQL on 127.0.0.1:5544 (its database created from
# src/App_Data/Schema.sql on first start), fastcgi-mono-server4 on 127.0.0.1:9088 and nginx on
# http://127.0.0.1:8088/.
#   ./site.sh start   build and start all three
#   ./site.sh stop    stop them
#   ./site.sh test    build, start, run the tests, stop
set -euo pipefail
ROOT=$(cd "$(dirname "$0")" && pwd)
RUN=$ROOT/.run
PGBIN=/usr/lib/postgresql/15/bin
PGPORT=5544
FCGIPORT=9088
WEBPORT=8088
PGDATA=$RUN/pg

# PostgreSQL refuses to run as root: then it runs as the postgres user, in /tmp where that user
# cannot reach the project's folder.
as_pg() { if [ "$(id -u)" = 0 ]; then (cd / && runuser -u postgres -- "$@"); else "$@"; fi; }
mkdir -p "$RUN" "$PGDATA"
if [ "$(id -u)" = 0 ]; then
  chown postgres "$PGDATA"
  as_pg test -w "$PGDATA" || PGDATA=/tmp/bloodbank-pg-$(printf %s "$ROOT" | md5sum | cut -c1-8)
  mkdir -p "$PGDATA" && chown postgres "$PGDATA"
fi

start() {
  dotnet build "$ROOT/src/App.vbproj" -nologo -v q
  [ -f "$PGDATA/PG_VERSION" ] || as_pg "$PGBIN/initdb" -D "$PGDATA" -U bloodbank --auth=trust >/dev/null
  as_pg "$PGBIN/pg_ctl" -D "$PGDATA" -o "-h 127.0.0.1 -p $PGPORT -k $PGDATA" -l "$PGDATA/server.log" -w start >/dev/null
  if ! psql -h 127.0.0.1 -p $PGPORT -U bloodbank -d bloodbank -c '' 2>/dev/null; then
    createdb -h 127.0.0.1 -p $PGPORT -U bloodbank bloodbank
    psql -q -1 -v ON_ERROR_STOP=1 -h 127.0.0.1 -p $PGPORT -U bloodbank -d bloodbank -f "$ROOT/src/App_Data/Schema.sql"
  fi
  MONO_IOMAP=all nohup fastcgi-mono-server4 /applications=/:"$ROOT/src" /socket=tcp:127.0.0.1:$FCGIPORT \
    >"$RUN/fastcgi.log" 2>&1 &
  echo $! >"$RUN/fastcgi.pid"
  cat >"$RUN/nginx.conf" <<CONF
daemon on;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events {}
http {
  access_log off;
  client_body_temp_path $RUN/nginx-body;
  fastcgi_temp_path $RUN/nginx-fastcgi;
  server {
    listen 127.0.0.1:$WEBPORT;
    root $ROOT/src;
    location / {
      fastcgi_pass 127.0.0.1:$FCGIPORT;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
  nginx -c "$RUN/nginx.conf" -p "$RUN" -e "$RUN/nginx-error.log"
  for _ in $(seq 60); do
    curl -sf -o /dev/null "http://127.0.0.1:$WEBPORT/Login.aspx" && break
    sleep 1
  done
  echo "Sign in at http://127.0.0.1:$WEBPORT/Login.aspx"
}

stop() {
  [ -f "$RUN/nginx.pid" ] && nginx -c "$RUN/nginx.conf" -p "$RUN" -e "$RUN/nginx-error.log" -s quit || true
  [ -f "$RUN/fastcgi.pid" ] && kill "$(cat "$RUN/fastcgi.pid")" 2>/dev/null || true
  rm -f "$RUN/fastcgi.pid"
  as_pg "$PGBIN/pg_ctl" -D "$PGDATA" -m fast stop >/dev/null 2>&1 || true
}

case "${1:-}" in
  start) start ;;
  stop) stop ;;
  test) trap stop EXIT; start; dotnet test "$ROOT/tests/Tests.vbproj" ;;
  *) echo "usage: $0 start|stop|test" >&2; exit 2 ;;
esac
