#!/bin/sh
# start.sh [PORT] : serves src/ (Service1.svc, JaldeBexApiService.svc, Web.config, bin/) on 127.0.0.1:PORT
# through fastcgi-mono-server4 behind nginx. The pids go to run/; scripts/stop.sh ends them.
set -e
PORT=${1:-8080}
ROOT=$(cd "$(dirname "$0")/.." && pwd)
RUN=$ROOT/run
mkdir -p "$RUN/tmp"
rm -f "$RUN/fcgi.sock"
sed -e "s#__PORT__#$PORT#g" -e "s#__RUN__#$RUN#g" -e "s#__ROOT__#$ROOT/src#g" "$ROOT/scripts/nginx.conf.in" > "$RUN/nginx.conf"
export MONO_IOMAP=all
setsid fastcgi-mono-server4 --applications=/:"$ROOT/src" --socket=unix:"$RUN/fcgi.sock" \
    --printlog --loglevels=Standard > "$RUN/fcgi.log" 2>&1 < /dev/null &
echo $! > "$RUN/fcgi.pid"
setsid nginx -p "$RUN" -c "$RUN/nginx.conf" > "$RUN/nginx.out" 2>&1 < /dev/null &
echo $! > "$RUN/nginx.pid"
for i in $(seq 1 50); do [ -S "$RUN/fcgi.sock" ] && break; sleep 0.2; done
echo "listening on http://127.0.0.1:$PORT"
