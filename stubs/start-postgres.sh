#!/usr/bin/env bash
# Stand-in for SQL Server: starts a throwaway PostgreSQL (Debian's) on 127.0.0.1 at the port that
# src/DBConfig.xml names, as the postgres user, and waits until it answers. Installs it if missing.
set -e
PORT=54329
DIR=/tmp/valvovex-pg
ls /usr/lib/postgresql/*/bin/pg_ctl >/dev/null 2>&1 || { apt-get update && apt-get install -y postgresql; }
BIN=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -n 1)
if [ "$(id -u)" = 0 ]; then AS="runuser -u postgres --"; else AS=""; fi
if $AS "$BIN/pg_isready" -q -h 127.0.0.1 -p $PORT; then exit 0; fi
rm -rf "$DIR" && mkdir -p "$DIR" && { [ -z "$AS" ] || chown postgres "$DIR"; }
$AS "$BIN/initdb" -D "$DIR/data" -U postgres --auth=trust >/dev/null
$AS "$BIN/pg_ctl" start -w -D "$DIR/data" -l "$DIR/log" -o "-p $PORT -k $DIR -c listen_addresses=127.0.0.1"
for i in $(seq 30); do $AS "$BIN/pg_isready" -q -h 127.0.0.1 -p $PORT && exit 0; sleep 1; done
echo "PostgreSQL did not answer on 127.0.0.1:$PORT" >&2; exit 1
