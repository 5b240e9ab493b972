#!/bin/bash
# Starts the OneGradeWeb web app on http://127.0.0.1:8006/ : fastcgi-mono-server4 (port 9006) behind an
# nginx on loopback. Needs: apt-get install -y mono-fastcgi-server4 nginx-light, and a build of
# src/SELDEVEX.csproj (its output goes to src/bin, the web root's bin). Ctrl-C stops both.
set -e
ROOT="$(cd "$(dirname "$0")/src" && pwd)"
RUN="${RUN_DIR:-/tmp/onegradeweb}"
mkdir -p "$RUN/tmp"
cat > "$RUN/nginx.conf" <<CONF
worker_processes 1;
pid $RUN/nginx.pid;
error_log $RUN/error.log;
events { worker_connections 64; }
http {
  access_log $RUN/access.log;
  client_body_temp_path $RUN/tmp; fastcgi_temp_path $RUN/tmp; proxy_temp_path $RUN/tmp; uwsgi_temp_path $RUN/tmp; scgi_temp_path $RUN/tmp;
  server {
    listen 127.0.0.1:8006;
    root $ROOT;
    # Mono's Response.Redirect leaves an app-relative "~/" in the Location header: send it back to the root.
    location ~ /~/ { rewrite ^.*/~/(.*)\$ /\$1 redirect; }
    location / {
      fastcgi_pass 127.0.0.1:9006;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
nginx -c "$RUN/nginx.conf" -g "daemon on;"
trap 'kill $(cat "$RUN/nginx.pid") 2>/dev/null' EXIT
MONO_IOMAP=all fastcgi-mono-server4 /applications=/:"$ROOT" /socket=tcp:127.0.0.1:9006 /printlog=true
