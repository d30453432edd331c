#!/usr/bin/env bash
# Stand-in for the maker's SQL Server: runs Debian's PostgreSQL 15 as a private cluster on
# 127.0.0.1:1433 with the role, database and tables that FormDYP's SQL uses (stubs/OleDb.vb
# hands that SQL to it through Npgsql).
#
#   stubs/sqlserver.sh                 start it (creates the cluster the first time)
#   stubs/sqlserver.sh stop            stop it
#
# The data folder is ${SQLSTUB_DIR:-/tmp/sqlstub}. Starting is idempotent and returns only once
# the server accepts connections. Run as root, it runs PostgreSQL as the postgres user.
set -euo pipefail

PGBIN=/usr/lib/postgresql/15/bin
DIR=${SQLSTUB_DIR:-/tmp/sqlstub}
PORT=1433
DB_USER='<user>'
DB_PASS='<password>'
DB_NAME='<database>'

if [ "$(id -u)" = 0 ]; then
    # initdb refuses root: hand the whole script to the postgres user.
    SCRIPT=$(cat "${BASH_SOURCE[0]}")
    mkdir -p "$DIR"
    chown postgres: "$DIR"
    cd /
    exec runuser -u postgres -- env SQLSTUB_DIR="$DIR" bash -c "$SCRIPT" sqlserver.sh "$@"
fi

DATA=$DIR/data
LOG=$DIR/postgres.log

if [ "${1:-start}" = stop ]; then
    if [ -f "$DATA/PG_VERSION" ] && "$PGBIN/pg_ctl" -D "$DATA" status >/dev/null 2>&1; then
        "$PGBIN/pg_ctl" -D "$DATA" -m fast -w stop
    fi
    exit 0
fi

mkdir -p "$DIR"
if [ -f "$DATA/PG_VERSION" ] && "$PGBIN/pg_ctl" -D "$DATA" status >/dev/null 2>&1; then
    exit 0
fi

if [ ! -f "$DATA/PG_VERSION" ]; then
    "$PGBIN/initdb" -D "$DATA" -U postgres -E UTF8 --locale=C.UTF-8 \
        --auth-local=trust --auth-host=scram-sha-256 >"$DIR/initdb.log"
    cat >>"$DATA/postgresql.conf" <<EOF
listen_addresses = '127.0.0.1'
port = $PORT
unix_socket_directories = '$DIR'
EOF
fi

"$PGBIN/pg_ctl" -D "$DATA" -l "$LOG" -w -t 60 start >/dev/null
for _ in $(seq 50); do
    "$PGBIN/pg_isready" -q -h 127.0.0.1 -p "$PORT" && break
    sleep 0.2
done
"$PGBIN/pg_isready" -q -h 127.0.0.1 -p "$PORT"

psql() { "$PGBIN/psql" -X -q -v ON_ERROR_STOP=1 -h "$DIR" -p "$PORT" -U postgres "$@"; }

# Role and database, each made only if missing.
if [ -z "$(psql -d postgres -tAc "select 1 from pg_roles where rolname = '$DB_USER'")" ]; then
    psql -d postgres -c "create role \"$DB_USER\" login password '$DB_PASS'"
fi
if [ -z "$(psql -d postgres -tAc "select 1 from pg_database where datname = '$DB_NAME'")" ]; then
    psql -d postgres -c "create database \"$DB_NAME\" owner \"$DB_USER\" encoding 'UTF8' template template0"
fi

# Tables, owned by the role. Names are lower case and unquoted, since PostgreSQL folds the
# unquoted names in FormDYP's SQL (siteName, IsVerify, Error, ...) to lower case.
psql -d "$DB_NAME" <<EOF
set client_min_messages = warning;
set role "$DB_USER";
-- adapter1 reads id, sitename, hostname, linkqq, duli, isfixed, classid, youpai by index;
-- adapter3 and GetProduct read the same with shoulu_text as column 7.
create table if not exists link (
    id          serial primary key,
    sitename    varchar(100) default '',
    hostname    varchar(255) default '',
    linkqq      varchar(50)  default '',
    duli        integer not null default 0,
    isfixed     integer not null default 0,
    classid     varchar(255) default '',   -- comma-separated class ids (AlbumCollector.checkin)
    youpai      integer not null default 0,
    shoulu_text text default '',           -- the supplier's product HTML
    delyn       integer not null default 0,
    isverify    integer not null default 0,
    show        integer not null default 0
);
-- FormDYP_Load: column 0 becomes the label's Tag, column 1 its Text.
create table if not exists class (
    id          serial primary key,
    classname   varchar(50) default '',
    classorder  integer not null default 0
);
-- addtime is text: FormDYP passes CStr(Now()), whose format follows the machine's culture.
create table if not exists search (
    id          serial primary key,
    searchname  varchar(255),
    yesorno     integer,
    addtime     varchar(50)
);
create table if not exists error (
    id          serial primary key,
    title       varchar(255),
    content     text,
    mobile      varchar(50),
    addtime     varchar(50)
);
EOF
