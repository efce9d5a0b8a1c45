#!/usr/bin/env bash
# Starts the site on 127.0.0.1: the SQL Server stand-in, Mono's FastCGI server and nginx, with the
# ports of site.conf. Prints the address; Ctrl-C stops all three. NO_BUILD=1 skips the build.
set -eu
ROOT=$(cd "$(dirname "$0")" && pwd)
. "$ROOT/site.conf"
export SQL_PORT MONO_IOMAP=all
mkdir -p "$RUN_DIR/tmp"
if [ -z "${NO_BUILD:-}" ]; then
  for project in src/App.vbproj stubs/SqlServer/SqlServer.vbproj; do
    dotnet build -v q -nologo "$ROOT/$project" >"$RUN_DIR/build.log" || { cat "$RUN_DIR/build.log"; exit 1; }
  done
fi

cat >"$RUN_DIR/nginx.conf" <<CONF
daemon off;
user root;
pid $RUN_DIR/nginx.pid;
error_log $RUN_DIR/nginx-error.log;
events {}
http {
  access_log off;
  client_max_body_size 20m;
  client_body_temp_path $RUN_DIR/tmp/body;
  fastcgi_temp_path $RUN_DIR/tmp/fastcgi;
  proxy_temp_path $RUN_DIR/tmp/proxy;
  uwsgi_temp_path $RUN_DIR/tmp/uwsgi;
  scgi_temp_path $RUN_DIR/tmp/scgi;
  server {
    listen 127.0.0.1:$HTTP_PORT;
    root $ROOT/src;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass 127.0.0.1:$FASTCGI_PORT;
    }
  }
}
CONF

pids=()
stop() { kill "${pids[@]}" 2>/dev/null || true; wait 2>/dev/null || true; }
trap 'stop; exit 0' INT TERM
trap stop EXIT
wait_port() { # port, name, pid: waits until the port listens, or fails when the process has ended
  for _ in $(seq 600); do
    (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null && return 0
    kill -0 "$3" 2>/dev/null || { echo "$2 did not start; see $RUN_DIR" >&2; exit 1; }
    sleep 0.1
  done
  echo "$2 did not start in time; see $RUN_DIR" >&2; exit 1
}

dotnet "$ROOT/stubs/SqlServer/bin/SqlServer.dll" "$SQL_PORT" "$DB_FILE" "$ROOT/src/App_Data" >"$RUN_DIR/sqlserver.log" 2>&1 &
pids+=($!); wait_port "$SQL_PORT" "The SQL Server stand-in" $!
PATH="$ROOT/stubs:$PATH" fastcgi-mono-server4 /applications=/:"$ROOT/src" /socket=tcp:127.0.0.1:"$FASTCGI_PORT" >"$RUN_DIR/fastcgi.log" 2>&1 &
pids+=($!); wait_port "$FASTCGI_PORT" "Mono's FastCGI server" $!
nginx -c "$RUN_DIR/nginx.conf" -p "$RUN_DIR" &
pids+=($!); wait_port "$HTTP_PORT" "nginx" $!
echo "The site runs at http://127.0.0.1:$HTTP_PORT/Admin/login.aspx (Ctrl-C stops it)"
wait
