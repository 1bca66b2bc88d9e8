#!/usr/bin/env bash
# ./run.sh start: starts the crossmatch page on 127.0.0.1 and leaves it running.
# ./run.sh test:  the same on a freshly loaded database, then the tests in tests/; stops what it started.
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD MODE=${1:?usage: ./run.sh start|test} PG_PORT=55432 FCGI_PORT=9045 HTTP_PORT=8045
RUN=$ROOT/.run/$MODE PG=/var/lib/postgresql/crossmatch-$MODE
URL=http://127.0.0.1:$HTTP_PORT/

dpkg -s mono-devel mono-fastcgi-server4 nginx-light postgresql >/dev/null 2>&1 || {
    apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y --no-install-recommends mono-devel mono-fastcgi-server4 nginx-light postgresql
}
PGBIN=$(ls -d /usr/lib/postgresql/*/bin | tail -1)

stop() {
    kill "$(cat "$RUN/nginx.pid")" "$(cat "$RUN/fcgi.pid")" 2>/dev/null || true
    su postgres -c "$PGBIN/pg_ctl -D $PG -m fast stop" >/dev/null || true
}
if [ "$MODE" = test ]; then rm -rf "$RUN" "$PG"; trap stop EXIT; fi
mkdir -p "$RUN"

NEW=""
if [ ! -d "$PG" ]; then
    mkdir "$PG" && chown postgres "$PG"
    su postgres -c "$PGBIN/initdb -A trust -U postgres -D $PG" >/dev/null
    NEW=1
fi
su postgres -c "$PGBIN/pg_ctl -D $PG -o '-k $PG -p $PG_PORT -c listen_addresses=127.0.0.1' -l $PG/server.log -w start" >/dev/null
if [ -n "$NEW" ]; then
    psql -q -h 127.0.0.1 -p $PG_PORT -U postgres -c "CREATE DATABASE bloodbank"
    psql -q -h 127.0.0.1 -p $PG_PORT -U postgres -d bloodbank -v ON_ERROR_STOP=1 -f src/App_Data/schema.sql
fi

dotnet build src/App.vbproj -nologo -v q
PATH=$ROOT/stubs:$PATH nohup fastcgi-mono-server4 /applications=/:$ROOT/src/ /socket=tcp:127.0.0.1:$FCGI_PORT >"$RUN/fcgi.log" 2>&1 &
echo $! >"$RUN/fcgi.pid"
cat >"$RUN/nginx.conf" <<CONF
pid $RUN/nginx.pid;
error_log $RUN/nginx.log;
events {}
http {
    access_log off;
    server {
        listen 127.0.0.1:$HTTP_PORT;
        location / {
            root $ROOT/src;
            fastcgi_pass 127.0.0.1:$FCGI_PORT;
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
        }
    }
}
CONF
nginx -c "$RUN/nginx.conf"
for i in $(seq 60); do curl -sf -o /dev/null "${URL}SignIn.axd" && break; sleep 1; done

if [ "$MODE" = test ]; then
    SITE_URL=$URL dotnet test tests/Tests.vbproj
else
    echo "Open ${URL}SignIn.axd?UserCode=U001&HoCode=H1"
fi
