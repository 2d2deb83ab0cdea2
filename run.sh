#!/usr/bin/env bash
# ./run.sh start: installs what is missing, starts PostgreSQL (creating the database from App_Data/schema.sql
# when it is not there), builds, and serves the site on http://127.0.0.1:8080/ (nginx in front of fastcgi-mono-server4).
# ./run.sh test: the same, then runs the tests.
set -euo pipefail
cd "$(dirname "$0")"
root=$(pwd)
run=/tmp/ebio-site

missing=""
command -v mono >/dev/null || missing="$missing mono-devel"
command -v fastcgi-mono-server4 >/dev/null || missing="$missing mono-fastcgi-server4"
command -v nginx >/dev/null || missing="$missing nginx-light"
[ -x /etc/init.d/postgresql ] || missing="$missing postgresql"
if [ -n "$missing" ]; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y $missing
fi

[ -n "$(pg_lsclusters -h)" ] || pg_createcluster "$(ls /usr/lib/postgresql | sort -V | tail -n 1)" main >/dev/null
service postgresql start >/dev/null
for i in $(seq 30); do su postgres -c "psql -tAc 'SELECT 1'" >/dev/null 2>&1 && break; sleep 1; done
if [ "$(su postgres -c "psql -tAc \"SELECT 1 FROM pg_roles WHERE rolname = 'ebio'\"")" != 1 ]; then
  su postgres -c "psql -qc \"CREATE ROLE ebio LOGIN PASSWORD 'ebio'\""
fi
if [ "$(su postgres -c "psql -tAc \"SELECT 1 FROM pg_database WHERE datname = 'ebio'\"")" != 1 ]; then
  su postgres -c "createdb -O ebio ebio"
  PGPASSWORD=ebio psql -h 127.0.0.1 -U ebio -d ebio -v ON_ERROR_STOP=1 -q -f App_Data/schema.sql
fi

dotnet build App.vbproj -nologo -v q

mkdir -p "$run"
[ -f "$run/nginx.pid" ] && kill "$(cat "$run/nginx.pid")" 2>/dev/null || true
pkill -f "fastcgi-mono-server4.exe /applications=/:$root " || true
sleep 1
PATH="$root/stubs:$PATH" nohup fastcgi-mono-server4 /applications=/:"$root" /socket=tcp:127.0.0.1:9000 >"$run/fastcgi.log" 2>&1 &
cat >"$run/nginx.conf" <<CONF
worker_processes 1;
pid $run/nginx.pid;
error_log $run/error.log;
events {}
http {
  access_log off;
  client_body_temp_path $run/body; fastcgi_temp_path $run/fastcgi; proxy_temp_path $run/proxy;
  uwsgi_temp_path $run/uwsgi; scgi_temp_path $run/scgi;
  server {
    listen 127.0.0.1:8080;
    root $root;
    location / {
      fastcgi_pass 127.0.0.1:9000;
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
    }
  }
}
CONF
nginx -c "$run/nginx.conf"
for i in $(seq 120); do
  [ "$(curl -s -o /dev/null -w '%{http_code}' http://127.0.0.1:8080/stubs/SignIn.aspx)" = 200 ] && break
  sleep 1
done
echo "The site is on http://127.0.0.1:8080/ (sign in at http://127.0.0.1:8080/stubs/SignIn.aspx as admin)"

if [ "${1:-start}" = test ]; then
  dotnet test tests/Tests.vbproj -nologo
fi
