#!/bin/sh
# stop.sh : ends the fastcgi-mono-server4 and nginx that scripts/start.sh started.
RUN=$(cd "$(dirname "$0")/.." && pwd)/run
kill $(cat "$RUN/fcgi.pid" "$RUN/nginx.pid" 2>/dev/null) 2>/dev/null || true
rm -f "$RUN/fcgi.sock" "$RUN/fcgi.pid" "$RUN/nginx.pid"
