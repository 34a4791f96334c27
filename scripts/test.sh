#!/usr/bin/env bash
# Builds, brings up MariaDB (sample data reloaded) and the site on TEST_PORT, runs the tests, then stops the
# site (also one that scripts/start.sh started) and MariaDB when this script started it.
set -uo pipefail
ROOT=$(cd "$(dirname "$0")/.." && pwd)
export PORT=${TEST_PORT:-18080} RESET_DB=1
mysqladmin ping >/dev/null 2>&1 || STARTED_DB=1
trap 'bash "$ROOT/scripts/stop.sh"; [ -z "${STARTED_DB:-}" ] || mysqladmin shutdown' EXIT
bash "$ROOT/scripts/start.sh" || exit 1
LORVETO_URL="http://127.0.0.1:$PORT/" LORVETO_ROOT="$ROOT" mono "$ROOT/tests/LorveTo.Tests/bin/Debug/net48/LorveTo.Tests.exe"
