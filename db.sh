#!/usr/bin/env bash
# Starts a private MariaDB on 127.0.0.1:3307 (data in /tmp, user pos, password pos) unless it runs already,
# then (re)creates the database named by the first argument with src/schema.sql and the stand-ins' table,
# and loads any further SQL files given. Usage: bash db.sh DATABASE [FILE.sql ...]
set -euo pipefail
cd "$(dirname "$0")"
db=$1; shift
dir=/tmp/clsmenupromise-mariadb
if ! command -v mariadbd >/dev/null; then
    apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y mariadb-server
fi
client="mariadb --no-defaults -uroot --socket=$dir/sock --default-character-set=utf8mb4"
if ! mariadb-admin --no-defaults -uroot --socket="$dir/sock" ping >/dev/null 2>&1; then
    rm -rf "$dir" && mkdir -p "$dir"
    mariadb-install-db --no-defaults --user=root --datadir="$dir/data" --auth-root-authentication-method=normal >"$dir/log" 2>&1
    mariadbd --no-defaults --user=root --datadir="$dir/data" --socket="$dir/sock" --pid-file="$dir/pid" \
        --bind-address=127.0.0.1 --port=3307 --skip-name-resolve >>"$dir/log" 2>&1 &
    for _ in $(seq 60); do mariadb-admin --no-defaults -uroot --socket="$dir/sock" ping >/dev/null 2>&1 && break; sleep 1; done
    $client -e "CREATE USER pos@'127.0.0.1' IDENTIFIED BY 'pos'; GRANT ALL ON *.* TO pos@'127.0.0.1';"
fi
$client -e "DROP DATABASE IF EXISTS \`$db\`; CREATE DATABASE \`$db\` CHARACTER SET utf8mb4;"
cat src/schema.sql stubs/TransferGroupDocumentType.sql "$@" | $client "$db"
