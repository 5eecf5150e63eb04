#!/usr/bin/env bash
# Stops what start.sh started: the host and PostgreSQL.
root=$(cd "$(dirname "$0")" && pwd)
pgdata=/var/lib/postgresql/sitelocations-$(echo "$root" | md5sum | cut -c1-8)
[ -f "$root/.run/fastcgi.pid" ] && kill -- -"$(cat "$root/.run/fastcgi.pid")" 2>/dev/null
[ -f "$root/.run/nginx.pid" ] && nginx -c "$root/.run/nginx.conf" -s stop 2>/dev/null
[ -d "$pgdata" ] && runuser -u postgres -- /usr/lib/postgresql/15/bin/pg_ctl -D "$pgdata" -w stop -m fast >/dev/null 2>&1
rm -f "$root/.run/fastcgi.pid"
exit 0
