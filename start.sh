#!/usr/bin/env bash
# Installs what is missing, builds the site, and starts MariaDB with the schema, the SMTP server and the site on
# http://127.0.0.1:8080/ (nginx in front of fastcgi-mono-server4). Safe to run again: it restarts what it started.
set -euo pipefail
root=$(cd "$(dirname "$0")" && pwd)
run="$root/.run"
mkdir -p "$run"

need=()
for p in mono-complete mono-fastcgi-server4 nginx-light mariadb-server python3-aiosmtpd; do
  dpkg -s "$p" >/dev/null 2>&1 || need+=("$p")
done
if [ ${#need[@]} -gt 0 ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${need[@]}" >/dev/null
fi

dotnet build "$root/src/App.vbproj" -nologo -v q
ln -sf ../stubs/Login.aspx "$root/src/Login.aspx"

# MariaDB and the schema
if ! mariadb-admin ping >/dev/null 2>&1; then
  service mariadb start >/dev/null
fi
mariadb < "$root/src/App_Data/schema.sql"

# what an earlier run started
for f in "$run"/*.pid; do
  [ -f "$f" ] && kill "$(cat "$f")" 2>/dev/null || true
  rm -f "$f"
done
sleep 1

# the SMTP server prints each message it receives into .run/smtp.log
nohup /usr/bin/python3 -u -m aiosmtpd -n -l 127.0.0.1:2525 > "$run/smtp.log" 2>&1 &
echo $! > "$run/smtp.pid"

PATH="$root/stubs:$PATH" nohup fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:9000 \
  > "$run/fastcgi.log" 2>&1 &
echo $! > "$run/fastcgi.pid"

cat > "$run/nginx.conf" <<CONF
daemon off;
pid $run/nginx.pid.run;
error_log $run/nginx-error.log;
events {}
http {
  access_log off;
  client_body_temp_path $run/nginx-body;
  server {
    listen 127.0.0.1:8080;
    root $root/src;
    location / {
      fastcgi_pass 127.0.0.1:9000;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
nohup nginx -c "$run/nginx.conf" > "$run/nginx.log" 2>&1 &
echo $! > "$run/nginx.pid"

# the first request compiles the pages: wait for the sign-in page
for i in $(seq 1 120); do
  if curl -sf -o /dev/null http://127.0.0.1:8080/Login.aspx; then
    echo "Started: http://127.0.0.1:8080/Theatre/TheatreBookingList.aspx"
    exit 0
  fi
  sleep 1
done
echo "The site did not answer; see $run/fastcgi.log" >&2
exit 1
