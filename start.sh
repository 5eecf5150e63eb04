#!/usr/bin/env bash
# Starts the Remote Site Locations page on http://127.0.0.1:8080: installs what a new machine
# lacks, builds, starts PostgreSQL with the schema (its data kept between starts), then nginx
# and fastcgi-mono-server4 serving src/.
set -euo pipefail
root=$(cd "$(dirname "$0")" && pwd)
run="$root/.run"
pgbin=/usr/lib/postgresql/15/bin
pgdata=/var/lib/postgresql/sitelocations-$(echo "$root" | md5sum | cut -c1-8)
mkdir -p "$run"

if ! command -v mono >/dev/null || ! command -v fastcgi-mono-server4 >/dev/null || ! command -v nginx >/dev/null; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-devel mono-fastcgi-server4 nginx-light >/dev/null
fi
if [ ! -f "$root/src/App_JScript/jquery-3.4.1.min.js" ]; then
    (cd "$run" && npm pack -s jquery@3.4.1 >/dev/null && tar xzf jquery-3.4.1.tgz package/dist/jquery.min.js)
    cp "$run/package/dist/jquery.min.js" "$root/src/App_JScript/jquery-3.4.1.min.js"
fi
dotnet build "$root/src/App.vbproj" -nologo -v q

"$root/stop.sh" >/dev/null 2>&1 || true
if [ ! -d "$pgdata" ]; then
    install -d -o postgres -m 700 "$pgdata"
    runuser -u postgres -- "$pgbin/initdb" -A trust -U postgres "$pgdata" >/dev/null
    runuser -u postgres -- "$pgbin/pg_ctl" -D "$pgdata" -l "$pgdata/log" -w -o "-p 5433 -h 127.0.0.1 -k /tmp" start >/dev/null
    psql -q -h 127.0.0.1 -p 5433 -U postgres -c "CREATE DATABASE sitelocations"
    psql -q -h 127.0.0.1 -p 5433 -U postgres -d sitelocations -v ON_ERROR_STOP=1 -f "$root/db/schema.sql"
else
    runuser -u postgres -- "$pgbin/pg_ctl" -D "$pgdata" -l "$pgdata/log" -w -o "-p 5433 -h 127.0.0.1 -k /tmp" start >/dev/null
fi

cat > "$run/nginx.conf" <<CONF
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events {}
http {
    access_log off;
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
nginx -c "$run/nginx.conf"
MONO_IOMAP=all setsid fastcgi-mono-server4 /applications=/:"$root/src/" /socket=tcp:127.0.0.1:9000 >"$run/fastcgi.log" 2>&1 &
echo $! >"$run/fastcgi.pid"
for _ in $(seq 60); do
    curl -s -o /dev/null http://127.0.0.1:8080/App_JScript/jquery-3.4.1.min.js && break
    sleep 1
done
echo "Remote Site Locations: http://127.0.0.1:8080/admin/sitelocations/default.aspx"
