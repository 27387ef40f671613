#!/usr/bin/env bash
# Builds everything, starts the private MariaDB (creating the database if new), the licence server
# stand-in, fastcgi-mono-server4 and nginx on 127.0.0.1:${PORT:-8080}, and prints the URL.
# `start.sh stop` stops them (the database keeps running; its data stays in .db/).
set -euo pipefail
cd "$(dirname "$0")/.."
# The servers started below keep no descriptor of the caller's open (a build lock, say).
for fd in /proc/$$/fd/*; do fd=${fd##*/}; [ "$fd" -gt 2 ] && [ "$fd" -lt 255 ] && eval "exec $fd>&-"; done 2>/dev/null
root=$PWD
run=$root/.run; web=$root/004_SysazoIncentiveWebSite/src; port=${PORT:-8080}

stop() {
  [ -f "$run/nginx.pid" ] && nginx -p "$run" -c "$run/nginx.conf" -s stop 2>/dev/null || true
  for p in mono license; do
    if [ -f "$run/$p.pid" ]; then kill "$(cat "$run/$p.pid")" 2>/dev/null || true; rm -f "$run/$p.pid"; fi
  done
}
stop
[ "${1:-}" = stop ] && exit 0

dotnet build Sysazo.Incentive.slnx -v q -nologo
bash scripts/db.sh
mkdir -p "$run/tmp" "$web/App_Data/log" "$web/App_Data/temp" "$web/App_Data/files"
export MONO_IOMAP=all

lic=stubs/LicenseServer/bin/Debug/net48/LicenseServer.exe
if [ -f "$lic" ]; then
  nohup mono "$lic" http://127.0.0.1:8091/license/ >"$run/license.log" 2>&1 &
  echo $! >"$run/license.pid"
fi

nohup fastcgi-mono-server4 /applications=/:"$web"/ /socket=tcp:127.0.0.1:9000 >"$run/mono.log" 2>&1 &
echo $! >"$run/mono.pid"

cat >"$run/nginx.conf" <<EOF
daemon on;
user root;
pid $run/nginx.pid;
error_log $run/error.log;
events { worker_connections 64; }
http {
  access_log $run/access.log;
  client_body_temp_path $run/tmp/body;
  proxy_temp_path $run/tmp/proxy;
  fastcgi_temp_path $run/tmp/fastcgi;
  uwsgi_temp_path $run/tmp/uwsgi;
  scgi_temp_path $run/tmp/scgi;
  client_max_body_size 50m;
  server {
    listen 127.0.0.1:$port;
    root $web;
    # ASP.NET's host serves nothing from its reserved folders; Mono's does, so nginx refuses them.
    location ~* ^/(bin|app_code|app_data|app_globalresources|app_localresources|app_browsers|app_webreferences)(/|\$) { return 404; }
    location / {
      fastcgi_pass 127.0.0.1:9000;
      include /etc/nginx/fastcgi_params;
      fastcgi_index default.aspx;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
    }
  }
}
EOF
nginx -p "$run" -c "$run/nginx.conf"
echo "Sysazo Incentive: http://127.0.0.1:$port/"
