#!/bin/sh
# Serves the book search site on http://127.0.0.1:PORT/AdvSearch.aspx (PORT defaults to 8080): fastcgi-mono-server4
# on 127.0.0.1:PORT+1 behind nginx, which runs from a temporary folder. Stops both on Ctrl-C or SIGTERM.
SITE=$(cd "$(dirname "$0")" && pwd)
PORT=${1:-8080}
RUN=$(mktemp -d)
chmod 755 "$RUN"
sed -e "s|@PORT@|$PORT|" -e "s|@FASTCGI_PORT@|$((PORT + 1))|" -e "s|@SITE@|$SITE|" "$SITE/nginx.conf" > "$RUN/nginx.conf"
fastcgi-mono-server4 /applications=/:"$SITE" /socket=tcp:127.0.0.1:$((PORT + 1)) &
FASTCGI=$!
nginx -p "$RUN" -c "$RUN/nginx.conf" -e "$RUN/error.log" -g "daemon off;" &
NGINX=$!
trap 'kill $NGINX $FASTCGI; rm -rf "$RUN"; exit' INT TERM
wait
