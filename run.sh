#!/bin/bash
# Starts the site on http://127.0.0.1:8080/mireRix/ : nginx in front of fastcgi-mono-server4.
# Stops all it started on Ctrl-C or when killed.
set -e
root="$(cd "$(dirname "$0")" && pwd)"
run="$root/.run"
mkdir -p "$run/nginx" "$root/src/Photos"
export PATH="$root/stubs:$PATH" MONO_IOMAP=all
trap 'trap - EXIT; kill $(jobs -p) 2>/dev/null; wait' EXIT INT TERM

fastcgi-mono-server4 /applications=/mireRix/:"$root/src/" /socket=tcp:127.0.0.1:9000 > "$run/mono.log" 2>&1 &

cat > "$run/nginx.conf" <<CONF
daemon off;
pid $run/nginx.pid;
error_log $run/nginx/error.log;
events {}
http {
  access_log off;
  client_body_temp_path $run/nginx; fastcgi_temp_path $run/nginx;
  proxy_temp_path $run/nginx; uwsgi_temp_path $run/nginx; scgi_temp_path $run/nginx;
  client_max_body_size 20m;
  server {
    listen 127.0.0.1:8080;
    root $root/src;
    location /mireRix/ {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass 127.0.0.1:9000;
    }
  }
}
CONF
nginx -c "$run/nginx.conf" &

echo "Site: http://127.0.0.1:8080/mireRix/Second_index.aspx"
wait
