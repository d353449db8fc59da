#!/usr/bin/env bash
# Starts the suite's database on this machine: MariaDB (as the current user, data under $LANVALOR_DB_DIR), loads
# database/ into it, then builds and starts the SQL Server stand-in on 127.0.0.1. Idempotent: what already runs is kept.
#   start-db.sh [start]   start (MariaDB loaded afresh from database/ whenever it is started)
#   start-db.sh reload    reload database/ into the running MariaDB
#   start-db.sh stop      stop the stand-in and MariaDB
#   start-db.sh status
# Needs apt packages mariadb-server and mariadb-client, and the dotnet SDK. Settings: standin.conf beside this file.
set -euo pipefail
here="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
repo="$(cd "$here/../.." && pwd)"
source "$here/standin.conf"
dir="$LANVALOR_DB_DIR"; sock="$dir/mysqld.sock"; dbpid="$dir/mysqld.pid"; sipid="$dir/standin.pid"
me="$(id -un)"

alive() { [ -f "$1" ] && kill -0 "$(cat "$1")" 2>/dev/null; }
client() { mariadb --no-defaults --socket="$sock" -u "$me" "$@"; }

logins() {
  local sql="" pair user pw
  for pair in $SQLSTANDIN_LOGINS; do
    user="${pair%%:*}"; pw="${pair#*:}"; pw="${pw//\'/\'\'}"
    sql+="CREATE USER IF NOT EXISTS '$user'@'localhost' IDENTIFIED BY '$pw'; ALTER USER '$user'@'localhost' IDENTIFIED BY '$pw'; GRANT ALL PRIVILEGES ON *.* TO '$user'@'localhost' WITH GRANT OPTION;"
  done
  client -e "$sql"
}

start_mariadb() {
  alive "$dbpid" && return 0
  mkdir -p "$dir/tmp"
  local opts=(--no-defaults --datadir="$dir/data" --user="$me" --lower-case-table-names=1
              --character-set-server=utf8mb4 --collation-server=utf8mb4_uca1400_as_ci)
  if [ ! -d "$dir/data/mysql" ]; then
    mariadb-install-db "${opts[@]}" --auth-root-authentication-method=socket --skip-test-db > "$dir/install.log" 2>&1 \
      || { cat "$dir/install.log" >&2; exit 1; }
  fi
  nohup setsid mariadbd "${opts[@]}" --socket="$sock" --pid-file="$dbpid" --skip-networking --tmpdir="$dir/tmp" \
    --log-error="$dir/mariadb.err" > /dev/null 2>&1 &
  for _ in $(seq 60); do client -e "SELECT 1" > /dev/null 2>&1 && break; sleep 0.5; done
  client -e "SELECT 1" > /dev/null || { tail -20 "$dir/mariadb.err" >&2; exit 1; }
  logins
  "$repo/database/load.sh" "$sock" || echo "start-db.sh: database/ did not load cleanly (see above)" >&2
}

start_standin() {
  alive "$sipid" && return 0
  dotnet build "$here/SqlServer.csproj" -c Release -v q -nologo > "$dir/standin-build.log" 2>&1 || { cat "$dir/standin-build.log" >&2; exit 1; }
  SQLSTANDIN_PORT="$SQLSTANDIN_PORT" SQLSTANDIN_SSRP_PORT="$SQLSTANDIN_SSRP_PORT" SQLSTANDIN_BACKEND="Server=$sock;Protocol=Unix" \
    nohup setsid dotnet "$here/bin/Release/net10.0/SqlServerStandIn.dll" > "$dir/standin.log" 2>&1 &
  echo $! > "$sipid"
  for _ in $(seq 60); do (exec 3<>"/dev/tcp/127.0.0.1/$SQLSTANDIN_PORT") 2>/dev/null && break; sleep 0.5; done
  (exec 3<>"/dev/tcp/127.0.0.1/$SQLSTANDIN_PORT") 2>/dev/null || { cat "$dir/standin.log" >&2; exit 1; }
}

stop() {
  if alive "$sipid"; then kill "$(cat "$sipid")"; fi
  rm -f "$sipid"
  if alive "$dbpid"; then
    local p; p="$(cat "$dbpid")"; kill "$p"
    for _ in $(seq 60); do kill -0 "$p" 2>/dev/null || break; sleep 0.5; done
  fi
}

case "${1:-start}" in
  start) start_mariadb; start_standin
         echo "SQL Server stand-in on 127.0.0.1,$SQLSTANDIN_PORT (MariaDB socket $sock; logs in $dir)" ;;
  reload) if alive "$dbpid"; then "$repo/database/load.sh" "$sock"; else start_mariadb; fi ;;
  stop) stop; echo "stopped" ;;
  status) alive "$dbpid" && echo "mariadb running" || echo "mariadb stopped"; alive "$sipid" && echo "stand-in running" || echo "stand-in stopped" ;;
  *) echo "usage: $0 [start|reload|stop|status]" >&2; exit 2 ;;
esac
