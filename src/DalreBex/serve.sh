#!/usr/bin/env bash
# Builds the archive site, makes its database from App_Data/schema.sql where it is missing, and serves
# it with fastcgi-mono-server4 behind nginx on http://127.0.0.1:$PORT/ (default 8080) until stopped.
# SITE names another copy of the site root to serve; NO_BUILD=1 skips the build.
set -euo pipefail
cd "$(dirname "$0")"
site=$(realpath "${SITE:-Web}")
port=${PORT:-8080}
fastcgi_port=${FASTCGI_PORT:-$((port + 1))}
[ -n "${NO_BUILD:-}" ] || dotnet build DalreBex.csproj
[ -f "$site/App_Data/dalrebex.db" ] || sqlite3 "$site/App_Data/dalrebex.db" < "$site/App_Data/schema.sql"

run=$(mktemp -d)
cat > "$run/nginx.conf" <<CONF
error_log $run/error.log;
pid $run/nginx.pid;
events {}
http {
    access_log off;
    client_body_temp_path $run;
    fastcgi_temp_path $run;
    server {
        listen 127.0.0.1:$port;
        root $site;
        location / {
            fastcgi_pass 127.0.0.1:$fastcgi_port;
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
        }
    }
}
CONF
fastcgi-mono-server4 /applications=/:"$site"/ /socket=tcp:127.0.0.1:"$fastcgi_port" &
fastcgi=$!
nginx -c "$run/nginx.conf" -g "daemon off;" &
web=$!
trap 'kill $fastcgi $web 2>/dev/null; rm -rf "$run"' EXIT
trap 'exit 0' TERM INT
echo "Serving $site on http://127.0.0.1:$port/"
wait
