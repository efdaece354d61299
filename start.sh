#!/bin/sh
# Builds the site and serves it in the foreground at http://127.0.0.1:8080/: nginx passes every
# request to fastcgi-mono-server4, which compiles the VB markup through stubs/vbnc.
set -e
cd "$(dirname "$0")"
dotnet build src/ASPVB.vbproj -nologo -v q
[ -f src/App_Data/NORTHWND.db ] || sqlite3 src/App_Data/NORTHWND.db < src/App_Data/NORTHWND.sql
conf=$(mktemp -d)
cat > "$conf/nginx.conf" <<CONF
pid $conf/nginx.pid;
error_log stderr;
events {}
http {
    access_log off;
    server {
        listen 127.0.0.1:8080;
        root $PWD/src;
        location / {
            include /etc/nginx/fastcgi.conf;
            fastcgi_param PATH_INFO "";
            fastcgi_pass 127.0.0.1:9000;
        }
    }
}
CONF
nginx -c "$conf/nginx.conf" -g 'daemon off;' &
PATH="$PWD/stubs:$PATH" exec fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:9000
