#!/usr/bin/env bash
# Builds the site and serves src/ on http://127.0.0.1:$PORT (default 8080) with Mono's FastCGI
# server behind nginx. Stops both when it ends (Ctrl-C or a signal).
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$(pwd)
PORT=${PORT:-8080}
FCGI_PORT=${FCGI_PORT:-$((PORT + 1))}

dotnet build src/App.vbproj -nologo -v quiet
npm install --no-audit --no-fund --silent
mkdir -p src/jquery
cp node_modules/jquery/dist/jquery.js node_modules/qwebchannel/qwebchannel.js src/jquery/

TMP=$(mktemp -d)
cat > "$TMP/nginx.conf" <<CONF
daemon off;
pid $TMP/nginx.pid;
error_log $TMP/error.log;
events {}
http {
    access_log $TMP/access.log;
    client_body_temp_path $TMP/body;
    fastcgi_temp_path $TMP/fastcgi;
    include /etc/nginx/mime.types;
    server {
        listen 127.0.0.1:$PORT;
        root $ROOT/src;
        location / {
            fastcgi_pass 127.0.0.1:$FCGI_PORT;
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
        }
    }
}
CONF

stop() {
    trap - EXIT INT TERM
    kill $(jobs -p) 2>/dev/null || true
    wait || true
    rm -rf "$TMP"
    exit 0
}
trap stop EXIT INT TERM

fastcgi-mono-server4 /applications=/:"$ROOT/src" /socket=tcp:127.0.0.1:$FCGI_PORT > "$TMP/fastcgi.log" 2>&1 &
nginx -c "$TMP/nginx.conf" -e "$TMP/error.log" &
echo "Serving http://127.0.0.1:$PORT/partner_welbevio_provioning.aspx?profile=1"
wait
