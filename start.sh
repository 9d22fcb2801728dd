#!/bin/sh
# Serves WebAlbum at http://127.0.0.1:8080/default.aspx: nginx in front of mono-fastcgi-server4.
# Usage: ./start.sh [site root] [http port] [fastcgi port]
here=$(cd "$(dirname "$0")" && pwd)
site=${1:-$here/WebAlbum}
run=$(mktemp -d)
sed -e "s|SITE|$site|; s/8080/${2:-8080}/; s/9000/${3:-9000}/" "$here/nginx.conf" > "$run/nginx.conf"
MONO_IOMAP=all fastcgi-mono-server4 /applications=/:"$site" /socket=tcp:127.0.0.1:${3:-9000} &
trap 'kill $!; rm -rf "$run"' EXIT INT TERM
nginx -p "$run" -c "$run/nginx.conf" -g 'daemon off;'
