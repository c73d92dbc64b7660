#!/usr/bin/env bash
# Starts the site: builds it when bin/ is missing, creates App_Data/jwgl.db from App_Data/jwgl.sql when
# the file is missing, and serves the site folder (src/ unless SITE says otherwise) with
# fastcgi-mono-server4 behind nginx on 127.0.0.1:$PORT (8080 unless PORT says otherwise).
set -eu
cd "$(dirname "$0")"
SITE=$(cd "${SITE:-src}" && pwd)
PORT=${PORT:-8080}
FCGI_PORT=${FCGI_PORT:-$((PORT + 1))}
[ -f "$SITE/bin/WEBJWGL20.dll" ] || dotnet build src/WEBJWGL20.vbproj -nologo -v q
[ -f "$SITE/App_Data/jwgl.db" ] || sqlite3 "$SITE/App_Data/jwgl.db" < "$SITE/App_Data/jwgl.sql"
RUN=$(mktemp -d)
chmod 755 "$RUN"  # nginx workers (nobody) keep large request bodies in its temp folders
cat > "$RUN/nginx.conf" <<CONF
daemon off;
pid $RUN/nginx.pid;
error_log $RUN/error.log;
events {}
http {
  access_log off;
  client_body_temp_path $RUN/body;
  fastcgi_temp_path $RUN/fastcgi;
  proxy_temp_path $RUN/proxy;
  uwsgi_temp_path $RUN/uwsgi;
  scgi_temp_path $RUN/scgi;
  server {
    listen 127.0.0.1:$PORT;
    root $SITE;
    location / {
      fastcgi_pass 127.0.0.1:$FCGI_PORT;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
fastcgi-mono-server4 /applications=/:"$SITE"/ /socket=tcp:127.0.0.1:$FCGI_PORT &
nginx -c "$RUN/nginx.conf" &
trap 'kill $(jobs -p) 2>/dev/null; rm -rf "$RUN"' EXIT
trap 'exit 0' TERM INT
echo "WEBJWGL20 at http://127.0.0.1:$PORT/INDEX.ASPX"
wait
