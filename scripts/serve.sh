#!/usr/bin/env bash
# Builds the page, starts a private MariaDB on 127.0.0.1:3307 (schema loaded when its data folder is new) and
# serves src/ with fastcgi-mono-server4 behind nginx at http://127.0.0.1:8080/Member_HistoryOfChangeCode.aspx.
# Runs until stopped (Ctrl+C, or a TERM signal), then stops what it started. RUN_DIR: the folder of its data
# and logs (.run by default).
set -euo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
run=${RUN_DIR:-$root/.run}
mkdir -p "$run"
export PATH="$root/scripts:$PATH" MONO_IOMAP=all

dotnet build "$root/src/App.vbproj" -nologo -v:q

trap 'kill $(jobs -p) 2>/dev/null; wait' EXIT
trap 'exit 0' INT TERM

new=
if [ ! -d "$run/db" ]; then
  mariadb-install-db --user=root --datadir="$run/db" --auth-root-authentication-method=normal >"$run/db-install.log"
  new=1
fi
mariadbd --user=root --datadir="$run/db" --socket="$run/db.sock" --port=3307 --bind-address=127.0.0.1 \
  --pid-file="$run/db.pid" >"$run/db.log" 2>&1 &
for _ in $(seq 60); do mariadb-admin --socket="$run/db.sock" ping >/dev/null 2>&1 && break; sleep 1; done
[ -z "$new" ] || mariadb --socket="$run/db.sock" <"$root/db/schema.sql"

fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:9000 >"$run/fastcgi.log" 2>&1 &

cat >"$run/nginx.conf" <<CONF
daemon off;
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events {}
http {
  access_log off;
  client_body_temp_path $run/nginx-body;
  fastcgi_temp_path $run/nginx-fastcgi;
  proxy_temp_path $run/nginx-proxy;
  uwsgi_temp_path $run/nginx-uwsgi;
  scgi_temp_path $run/nginx-scgi;
  server {
    listen 127.0.0.1:8080;
    root $root/src;
    location / {
      fastcgi_pass 127.0.0.1:9000;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
nginx -c "$run/nginx.conf" &
echo "Serving http://127.0.0.1:8080/Member_HistoryOfChangeCode.aspx"
wait
