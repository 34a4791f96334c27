#!/usr/bin/env bash
# Starts the site: MariaDB (database loaded when missing), the build, fastcgi-mono-server4 and nginx.
# PORT (default 8080) is the site's port on 127.0.0.1, FCGI_PORT (default PORT+1000) the Mono host's.
set -euo pipefail
ROOT=$(cd "$(dirname "$0")/.." && pwd)
PORT=${PORT:-8080}
FCGI_PORT=${FCGI_PORT:-$((PORT + 1000))}
RUN=$ROOT/.run
mkdir -p "$RUN"

bash "$ROOT/scripts/db.sh"

if [ "${SKIP_BUILD:-}" != 1 ]; then
    dotnet build "$ROOT/LorveTo.slnx" -v q -nologo > "$RUN/build.log" 2>&1 || { tail -30 "$RUN/build.log"; exit 1; }
fi

bash "$ROOT/scripts/stop.sh" >/dev/null 2>&1 || true
mkdir -p "$RUN"/{body,fastcgi,proxy,uwsgi,scgi}
nohup fastcgi-mono-server4 /applications=/:"$ROOT/src/" /socket=tcp:127.0.0.1:$FCGI_PORT \
    > "$RUN/mono.log" 2>&1 &
echo $! > "$RUN/mono.pid"
sed -e "s|@RUN@|$RUN|g" -e "s|@PORT@|$PORT|g" -e "s|@FCGI_PORT@|$FCGI_PORT|g" -e "s|@SRC@|$ROOT/src|g" \
    "$ROOT/scripts/nginx.conf" > "$RUN/nginx.conf"
nginx -c "$RUN/nginx.conf"

for i in $(seq 1 120); do
    if curl -s -o /dev/null -w '%{http_code}' "http://127.0.0.1:$PORT/LoginCliente.aspx" | grep -q 200; then
        echo "LorveTo is running: http://127.0.0.1:$PORT/LoginCliente.aspx"
        exit 0
    fi
    sleep 1
done
echo "the site did not answer; see $RUN/mono.log" >&2
exit 1
