#!/bin/bash
# Starts the site on http://127.0.0.1:8080/mireRix/ : MariaDB, the SQL Server stand-in, and nginx in
# front of fastcgi-mono-server4.
# Stops all it started on Ctrl-C or when killed.
set -e
root="$(cd "$(dirname "$0")" && pwd)"
run="$root/.run"
mkdir -p "$run/nginx" "$root/src/Photos"
export PATH="$root/stubs:$PATH" MONO_IOMAP=all
trap 'trap - EXIT; kill $(jobs -p) 2>/dev/null; wait' EXIT INT TERM

# MariaDB with its own data folder, created and loaded from db/mirerix.sql when absent.
me="$(id -un)"
if [ ! -d "$run/mariadb" ]; then
  mariadb-install-db --no-defaults --datadir="$run/mariadb" --user="$me" > "$run/mariadb-install.log" 2>&1
  fresh=1
fi
mariadbd --no-defaults --datadir="$run/mariadb" --socket="$run/mariadb.sock" --pid-file="$run/mariadb.pid" \
  --bind-address=127.0.0.1 --port=3307 --user="$me" --character-set-server=utf8mb4 > "$run/mariadb.log" 2>&1 &
until mariadb-admin --socket="$run/mariadb.sock" -u "$me" ping > /dev/null 2>&1; do sleep 0.5; done
if [ -n "$fresh" ]; then
  { echo "CREATE DATABASE mirerix CHARACTER SET utf8mb4;"
    echo "CREATE USER 'mirerix'@'127.0.0.1' IDENTIFIED BY 'mirerix';"
    echo "GRANT ALL ON mirerix.* TO 'mirerix'@'127.0.0.1';"
    echo "USE mirerix;"; cat "$root/db/mirerix.sql"; } | mariadb --socket="$run/mariadb.sock" -u "$me" \
    || { kill $(jobs -p); wait; rm -rf "$run/mariadb"; exit 1; }
fi

# The SQL Server stand-in (stubs/SqlServer) on 127.0.0.1:1433, handing the work to MariaDB.
dotnet build "$root/src/mirerix.vbproj" > "$run/build.log"
dotnet build "$root/stubs/SqlServer" -o "$root/stubs/SqlServer/bin" > "$run/build-sqlserver.log"
dotnet "$root/stubs/SqlServer/bin/SqlServer.dll" 1433 "Server=127.0.0.1;Port=3307" > "$run/sqlserver.log" 2>&1 &
until (exec 3<> /dev/tcp/127.0.0.1/1433) 2> /dev/null; do sleep 0.3; done

fastcgi-mono-server4 /applications=/mireRix/:"$root/src/" /socket=tcp:127.0.0.1:9000 > "$run/mono.log" 2>&1 &

cat > "$run/nginx.conf" <<CONF
daemon off;
pid $run/nginx.pid;
error_log $run/nginx/error.log;
events {}
http {
  access_log off;
  charset utf-8;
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
