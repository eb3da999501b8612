#!/bin/sh
# Serves the site on 127.0.0.1:$PORT (default 8080): fastcgi-mono-server4 behind nginx, in the
# foreground; Ctrl+C stops both. SITE names another copy of src/ to serve, already built.
set -e
cd "$(dirname "$0")"
PORT=${PORT:-8080}
[ -n "$SITE" ] || dotnet build src/App.vbproj -nologo -v q
SITE=$(realpath "${SITE:-src}")
[ -f "$SITE/App_Data/CAS.db" ] || sqlite3 "$SITE/App_Data/CAS.db" < "$SITE/App_Data/schema.sql"
RUN=$(mktemp -d)
cat > "$RUN/nginx.conf" <<CONF
daemon off;
user $(id -un);
pid $RUN/nginx.pid;
error_log $RUN/error.log;
events {}
http {
  access_log off;
  charset utf-8;
  client_body_temp_path $RUN;
  fastcgi_temp_path $RUN;
  server {
    listen 127.0.0.1:$PORT;
    root $SITE;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
      fastcgi_pass unix:$RUN/mono.sock;
    }
  }
}
CONF
MONO_IOMAP=all fastcgi-mono-server4 /applications=/:"$SITE" /socket=unix /filename="$RUN/mono.sock" &
MONO=$!
nginx -c "$RUN/nginx.conf" -p "$RUN" &
NGINX=$!
trap 'kill $MONO $NGINX 2>/dev/null; wait; rm -rf "$RUN"' INT TERM EXIT
echo "Serving http://127.0.0.1:$PORT/IP/PrintAdvance.aspx"
wait
