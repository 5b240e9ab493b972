#!/bin/bash
# Starts the OneGrade Plus web app (011_BrileDor with 001_ASP and 013_IxdeRex) at http://127.0.0.1:${PORT:-8011}/ :
# nginx on loopback in front of fastcgi-mono-server4 (apt-get install -y mono-complete mono-fastcgi-server4 nginx-light).
# Builds first unless --no-build is given; stops both servers on Ctrl+C / TERM.
set -e
HERE="$(cd "$(dirname "$0")" && pwd)"
ROOT="$HERE/src"
PORT=${PORT:-8011}
FCGI=${FCGI_PORT:-9011}
RUN=${RUN_DIR:-/tmp/briledor-web}
[ "$1" = "--no-build" ] || dotnet build "$HERE/../001_ASP/src/App_Code.csproj" -nologo -v q
mkdir -p "$RUN/tmp" "$ROOT/App_Data/Logs"
cat > "$RUN/nginx.conf" <<CONF
worker_processes 1;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events { worker_connections 64; }
http {
  access_log off;
  client_body_temp_path $RUN/tmp; proxy_temp_path $RUN/tmp; fastcgi_temp_path $RUN/tmp; uwsgi_temp_path $RUN/tmp; scgi_temp_path $RUN/tmp;
  server {
    listen 127.0.0.1:$PORT;
    root $ROOT;
    location / {
      fastcgi_pass 127.0.0.1:$FCGI;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
MONO_IOMAP=all fastcgi-mono-server4 /applications=/:"$ROOT" /socket=tcp:127.0.0.1:$FCGI /logfile="$RUN/fastcgi.log" /loglevels=Standard &
FPID=$!
nginx -c "$RUN/nginx.conf" -p "$RUN"
trap 'nginx -c "$RUN/nginx.conf" -p "$RUN" -s stop; kill $FPID' INT TERM EXIT
echo "OneGrade Plus: http://127.0.0.1:$PORT/"
wait $FPID
