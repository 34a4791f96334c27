#!/usr/bin/env bash
# Stops what scripts/start.sh started (nginx and the Mono host); MariaDB keeps running.
ROOT=$(cd "$(dirname "$0")/.." && pwd)
RUN=$ROOT/.run
[ -f "$RUN/nginx.pid" ] && kill "$(cat "$RUN/nginx.pid")" 2>/dev/null
[ -f "$RUN/mono.pid" ] && kill "$(cat "$RUN/mono.pid")" 2>/dev/null
rm -f "$RUN/nginx.pid" "$RUN/mono.pid"
exit 0
