#!/usr/bin/env bash
# Serves the report page on http://127.0.0.1:8080/ : installs what is missing, starts MariaDB with db/ loaded
# (unless one answers already), builds, and runs Mono's FastCGI server behind nginx.
#   bash start.sh        start
#   bash start.sh stop   stop what it started
set -e
cd "$(dirname "$0")"
ROOT=$PWD
RUN=$ROOT/.run
stop() {
    for p in "$@"; do
        [ -f "$RUN/$p.pid" ] || continue
        pid=$(cat "$RUN/$p.pid")
        kill "$pid" 2>/dev/null || true
        while kill -0 "$pid" 2>/dev/null; do sleep 0.2; done
        rm -f "$RUN/$p.pid"
    done
}
if [ "$1" = stop ]; then stop fastcgi nginx mariadb; exit 0; fi

missing=""
for p in mariadb-server mono-devel mono-fastcgi-server4 nginx-light; do
    dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"
done
if [ -n "$missing" ]; then
    apt-get update -q
    DEBIAN_FRONTEND=noninteractive apt-get install -y -q $missing
fi
mkdir -p "$RUN"

# MariaDB on 127.0.0.1, with the schema and the sample data
if ! mariadb-admin -h127.0.0.1 -ureport -preport ping >/dev/null 2>&1; then
    rm -rf "$RUN/db"
    mariadb-install-db --user=root --datadir="$RUN/db" >/dev/null
    mariadbd --user=root --datadir="$RUN/db" --bind-address=127.0.0.1 --port=3306 --socket="$RUN/mysql.sock" \
        --pid-file="$RUN/mariadb.pid" --skip-log-bin >"$RUN/mariadb.log" 2>&1 &
    for i in $(seq 60); do mariadb-admin --socket="$RUN/mysql.sock" ping >/dev/null 2>&1 && break; sleep 1; done
    { echo "CREATE DATABASE inventory CHARACTER SET utf8mb4;"
      echo "CREATE USER 'report'@'localhost' IDENTIFIED BY 'report'; GRANT ALL ON inventory.* TO 'report'@'localhost';"
      echo "CREATE USER 'report'@'127.0.0.1' IDENTIFIED BY 'report'; GRANT ALL ON inventory.* TO 'report'@'127.0.0.1';"
      echo "USE inventory;"; cat db/schema.sql db/data.sql; } | mariadb --socket="$RUN/mysql.sock" -uroot
fi

dotnet build src/App.vbproj -nologo -v q

# Mono's FastCGI server, and nginx in front of it
stop fastcgi nginx
fastcgi-mono-server4 --applications=/:"$ROOT/src" --socket=tcp:127.0.0.1:9000 >"$RUN/fastcgi.log" 2>&1 &
echo $! >"$RUN/fastcgi.pid"
cat >"$RUN/nginx.conf" <<CONF
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events {}
http {
    access_log off;
    client_body_temp_path $RUN;
    fastcgi_temp_path $RUN;
    server {
        listen 127.0.0.1:8080;
        root $ROOT/src;
        index Frm_Report_Transfer_Receipt.aspx;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
            fastcgi_pass 127.0.0.1:9000;
        }
    }
}
CONF
nginx -c "$RUN/nginx.conf"
for i in $(seq 120); do
    curl -s -o /dev/null -w '%{http_code}' http://127.0.0.1:8080/Frm_Report_Transfer_Receipt.aspx 2>/dev/null | grep -q 200 && break
    sleep 1
done
echo "The page: http://127.0.0.1:8080/Frm_Report_Transfer_Receipt.aspx"
