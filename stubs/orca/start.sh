#!/usr/bin/env bash
# ORCA データベースの代替 (stand-in) を起動する: ORCA のサーバーは手に入らないので、
# この機械の PostgreSQL 15 を 127.0.0.1 で動かし、ユーザー orca (パスワード orca) と
# データベースを作ってスキーマ (schema.sql) を入れる。
#   bash stubs/orca/start.sh [データベース名 (既定 orca)] [--sample]
# --sample を付けると見本データ (sample.sql) も入れる。データベースは毎回作り直す。
# 環境変数 ORCA_PGDATA (データの置き場、既定 /tmp/orca-standin) と ORCA_PGPORT (既定 5432)。
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
db=${1:-orca}
pgbin=/usr/lib/postgresql/15/bin
data=${ORCA_PGDATA:-/tmp/orca-standin}
port=${ORCA_PGPORT:-5432}

# initdb は root では動かないので、root なら postgres ユーザーで動かす
as_owner() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }
if [ "$(id -u)" = 0 ]; then
    id postgres >/dev/null 2>&1 || useradd --system --no-create-home postgres
    mkdir -p "$data" && chown postgres "$data"
fi

if [ ! -f "$data/PG_VERSION" ]; then
    as_owner "$pgbin/initdb" -D "$data" -U postgres -E UTF8 --locale=C --auth-local=trust --auth-host=scram-sha-256 >/dev/null
fi
if ! as_owner "$pgbin/pg_ctl" -D "$data" status >/dev/null 2>&1; then
    as_owner "$pgbin/pg_ctl" -D "$data" -w -l "$data/server.log" \
        -o "-c listen_addresses=127.0.0.1 -p $port -k $data" start >/dev/null
fi

psql_su() { PGOPTIONS="-c client_min_messages=warning" as_owner psql -h "$data" -p "$port" -U postgres -v ON_ERROR_STOP=1 -q "$@"; }
psql_su -d postgres <<SQL
SELECT 'CREATE ROLE orca LOGIN PASSWORD ''orca''' WHERE NOT EXISTS (SELECT 1 FROM pg_roles WHERE rolname = 'orca') \gexec
DROP DATABASE IF EXISTS "$db";
CREATE DATABASE "$db" OWNER orca;
SQL
PGPASSWORD=orca psql -h 127.0.0.1 -p "$port" -U orca -d "$db" -v ON_ERROR_STOP=1 -q -f "$here/schema.sql"
if [ "${2:-}" = "--sample" ]; then
    PGPASSWORD=orca psql -h 127.0.0.1 -p "$port" -U orca -d "$db" -v ON_ERROR_STOP=1 -q -f "$here/sample.sql"
fi
echo "ORCA stand-in: 127.0.0.1:$port database $db user orca password orca"
