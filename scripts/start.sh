#!/usr/bin/env bash
# Installs what the site needs (Debian packages), builds the module, the example portal and the
# stand-ins, and starts them all: PostgreSQL, the mail stand-in (localhost:2525, STARTTLS), the
# sign-in services' stand-in (127.0.0.1:8091), the site under mono-fastcgi-server4 behind nginx.
# Everything it writes goes to run/. "scripts/start.sh stop" stops what it started.
set -euo pipefail
top=$(cd "$(dirname "$0")/.." && pwd)
run=$top/run
stop() {
  for p in "$run"/*.pid; do [ -f "$p" ] && kill "$(cat "$p")" 2>/dev/null; rm -f "$p"; done
  return 0
}
stop
[ "${1:-}" = stop ] && exit 0

packages="mono-complete mono-fastcgi-server4 nginx-light postgresql openssl ca-certificates-mono"
if ! dpkg -s $packages >/dev/null 2>&1; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $packages >/dev/null
fi

cd "$top"
mkdir -p "$run"
for p in example/ExampleHost.vbproj stubs/SignInServices/SignInServices.vbproj stubs/SmtpServer/SmtpServer.vbproj; do
  dotnet build -c Release -v q -nologo "$p" >"$run/build.log" || { grep -E "error" "$run/build.log"; exit 1; }
done

site=$run/site
rm -rf "$site" && mkdir -p "$site/bin" "$site/App_Data" "$site/DesktopModules/SYBEVAN_LogIn/img" "$run/mail"
cp example/web.config example/Global.asax example/Default.aspx "$site/"
cp example/bin/Release/*.dll "$site/bin/"
cp src/*.ascx "$site/DesktopModules/SYBEVAN_LogIn/"
cp src/img/* "$site/DesktopModules/SYBEVAN_LogIn/img/"
chmod -R a+rwX "$site"

bash scripts/db.sh
bash scripts/mailcert.sh "$run/certs"

start() { # name, command...
  local name=$1; shift
  nohup "$@" >"$run/$name.log" 2>&1 &
  echo $! >"$run/$name.pid"
}
start smtp mono stubs/SmtpServer/bin/Release/SmtpServer.exe 2525 "$run/certs/server.p12" smtp "$run/mail"
start signin mono stubs/SignInServices/bin/Release/SignInServices.exe http://127.0.0.1:8091/ "$run/services.log"
start fastcgi fastcgi-mono-server4 /applications=/:"$site" /socket=tcp:127.0.0.1:9000

cat >"$run/nginx.conf" <<CONF
daemon off;
user www-data;
pid $run/nginx.pid.tmp;
error_log $run/nginx-error.log;
events {}
http {
  access_log off;
  client_max_body_size 20m;
  server {
    listen 127.0.0.1:8080;
    root $site;
    location / {
      index Default.aspx;
      fastcgi_index Default.aspx;
      fastcgi_pass 127.0.0.1:9000;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
start nginx nginx -c "$run/nginx.conf"

for i in $(seq 1 120); do
  code=$(curl -s -o /dev/null -w '%{http_code}' 'http://127.0.0.1:8080/Default.aspx?tabid=2' || true)
  [ "$code" = 200 ] && break
  sleep 1
done
[ "$code" = 200 ] || { echo "the site did not start (HTTP $code); see run/*.log"; tail -n 20 "$run"/*.log; exit 1; }
echo "Site: http://127.0.0.1:8080/Default.aspx?tabid=2 (host user: host, password in example/web.config)"
