#!/usr/bin/env bash
# ./run.sh       builds and serves the site on 127.0.0.1:${PORT:-8080} until stopped (Ctrl+C)
# ./run.sh test  builds, serves the site on a fresh database from Schema.sql and runs the tests
set -e
cd "$(dirname "$0")"
if [ "$1" = test ]; then
    PORT=${PORT:-8091}
    rm -f src/App_Data/App.db
fi
PORT=${PORT:-8080}
root=$PWD
dotnet build src/App.vbproj -nologo -v q
mkdir -p src/Obsalia
ln -sf "$root/stubs/Login.aspx" src/Obsalia/Login.aspx
[ -f src/App_Data/App.db ] || sqlite3 src/App_Data/App.db < src/App_Data/Schema.sql

run=$(mktemp -d)
cat > "$run/nginx.conf" <<CONF
pid nginx.pid;
error_log stderr;
events {}
http {
    access_log off;
    server {
        listen 127.0.0.1:$PORT;
        root $root/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
            fastcgi_pass 127.0.0.1:$((PORT + 1000));
        }
    }
}
CONF
fastcgi-mono-server4 /socket=tcp:127.0.0.1:$((PORT + 1000)) /applications=/:"$root/src" &
fastcgi=$!
nginx -p "$run" -c nginx.conf -g 'daemon off; master_process off;' &
web=$!
trap 'kill $fastcgi $web; rm -rf "$run"' EXIT
for _ in $(seq 60); do curl -sf -o /dev/null "http://127.0.0.1:$PORT/Obsalia/Login.aspx" && break; sleep 1; done
echo "Serving http://127.0.0.1:$PORT/Dashboard.aspx"
if [ "$1" = test ]; then
    SITE_URL=http://127.0.0.1:$PORT dotnet test tests -nologo
else
    wait
fi
