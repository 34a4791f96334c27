#!/usr/bin/env bash
# Starts MariaDB when it is not running, and creates the lorveto database from stubs/Database when it
# is missing (RESET_DB=1 drops and reloads it).
set -euo pipefail
ROOT=$(cd "$(dirname "$0")/.." && pwd)
if ! mysqladmin ping >/dev/null 2>&1; then
    mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
    nohup mysqld_safe > /dev/null 2>&1 &
    for i in $(seq 1 60); do mysqladmin ping >/dev/null 2>&1 && break; sleep 1; done
fi
[ "${RESET_DB:-}" = 1 ] && mysql -e "DROP DATABASE IF EXISTS lorveto"
if ! mysql -e "USE lorveto" 2>/dev/null; then
    mysql -e "CREATE DATABASE lorveto CHARACTER SET utf8mb4;
        CREATE USER IF NOT EXISTS 'lorveto'@'localhost' IDENTIFIED BY 'lorveto';
        CREATE USER IF NOT EXISTS 'lorveto'@'127.0.0.1' IDENTIFIED BY 'lorveto';
        GRANT ALL ON lorveto.* TO 'lorveto'@'localhost';
        GRANT ALL ON lorveto.* TO 'lorveto'@'127.0.0.1';"
    for f in "$ROOT"/stubs/Database/*.sql; do mysql lorveto < "$f"; done
fi
