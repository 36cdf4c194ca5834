#!/usr/bin/env bash
# Starts the web site: the SQL stand-in (unless something already listens on its port),
# fastcgi-mono-server4 with the site (Zenvanex.Website/src) and the file server's stand-in
# (stubs/FileServer, at /FileServer/) and nginx on 127.0.0.1:8080.
# `bash start-site.sh stop` stops what it started. Ports: SITE_PORT, FASTCGI_PORT, SQL_PORT.
set -uo pipefail
cd "$(dirname "$0")"
root=$PWD
site=$root/Zenvanex.Website/src
port=${SITE_PORT:-8080}; fcgi=${FASTCGI_PORT:-9000}; sql=${SQL_PORT:-1433}
run=${SITE_RUN:-/tmp/zenvanex-site-$port-$(echo "$root" | md5sum | cut -c1-8)}
export MONO_IOMAP=all
listening() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }
stop() { for p in nginx fastcgi sql; do [ -f "$run/$p.pid" ] && kill "$(cat "$run/$p.pid")" 2>/dev/null; rm -f "$run/$p.pid"; done; }
if [ "${1:-start}" = stop ]; then stop; exit 0; fi
stop; mkdir -p "$run"
for i in $(seq 50); do listening "$fcgi" || listening "$port" || break; sleep 0.2; done
if ! listening "$sql"; then
  mono stubs/SqlServer/bin/SqlServer.exe "$sql" >"$run/sql.log" 2>&1 & echo $! >"$run/sql.pid"
fi
PATH=$root/stubs:$PATH nohup fastcgi-mono-server4 "/applications=/:$site/,/FileServer/:$root/stubs/FileServer/" "/socket=tcp:127.0.0.1:$fcgi" \
  /printlog=true >"$run/fastcgi.log" 2>&1 & echo $! >"$run/fastcgi.pid"
sed -e "s#SITE_ROOT#$site#; s#FILESERVER_ROOT#$root/stubs/FileServer#; s#127.0.0.1:8080#127.0.0.1:$port#; s#127.0.0.1:9000#127.0.0.1:$fcgi#" \
  stubs/nginx/zenvanex.conf >"$run/nginx.conf"
# nginx's workers run as this user, who can read the checkout (root's default worker user may not)
nginx -p "$run" -c "$run/nginx.conf" -g "daemon off; user $(id -un) $(id -gn);" >"$run/nginx.log" 2>&1 & echo $! >"$run/nginx.pid"
for i in $(seq 60); do listening "$port" && listening "$fcgi" && listening "$sql" && exit 0; sleep 1; done
echo "start-site.sh: the site did not come up; see $run/*.log" >&2; exit 1
