#!/bin/bash
# The Dental Category master page: build, test, start (see README.md).
#   bash run.sh test    builds, loads a fresh test database, serves the page and runs tests/
#   bash run.sh start   builds, loads the database and serves the page until stopped
set -e
cd "$(dirname "$0")"
ROOT=$PWD

setup() {
    if ! dpkg -s mono-devel mono-fastcgi-server4 nginx-light postgresql >/dev/null 2>&1; then
        apt-get update -qq
        DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-devel mono-fastcgi-server4 nginx-light postgresql >/dev/null
    fi
    [ -f src/node_modules/jquery/dist/jquery.min.js ] || npm install --prefix src --no-save --no-package-lock jquery >/dev/null
    dotnet build src/App.vbproj -nologo -v q
    service postgresql start >/dev/null
    if ! su postgres -c "psql -tAc \"SELECT 1 FROM pg_roles WHERE rolname = 'dental'\"" | grep -q 1; then
        su postgres -c "psql -qc \"CREATE ROLE dental LOGIN PASSWORD 'dental'\""
    fi
}

# load DATABASE: creates the database when missing and loads db/schema.sql into it.
load() {
    su postgres -c "psql -tAc \"SELECT 1 FROM pg_database WHERE datname = '$1'\"" | grep -q 1 || su postgres -c "createdb -O dental $1"
    PGPASSWORD=dental psql -qX -h 127.0.0.1 -U dental -d "$1" -v ON_ERROR_STOP=1 -f db/schema.sql
}

# serve SITE PORT: nginx on 127.0.0.1:PORT in front of fastcgi-mono-server4 on PORT+1.
serve() {
    local dir=/tmp/dental-host-$2
    rm -rf "$dir" && mkdir -p "$dir"
    cat > "$dir/nginx.conf" <<EOF
daemon off;
pid $dir/nginx.pid;
error_log $dir/error.log;
events {}
http {
    access_log off;
    client_body_temp_path $dir/body;
    fastcgi_temp_path $dir/fastcgi;
    server {
        listen 127.0.0.1:$2;
        root $1;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
            fastcgi_pass 127.0.0.1:$(($2 + 1));
        }
    }
}
EOF
    fastcgi-mono-server4 /applications=/:"$1" /socket=tcp:127.0.0.1:$(($2 + 1)) >"$dir/mono.log" 2>&1 &
    nginx -p "$dir" -c "$dir/nginx.conf" &
    trap 'kill $(jobs -p) 2>/dev/null' EXIT
    for _ in $(seq 120); do
        curl -sf -o /dev/null "http://127.0.0.1:$2/frmDentalOrderingMaster.aspx" && return 0
        sleep 1
    done
    echo "the page did not answer; see $dir/mono.log" >&2
    return 1
}

case "$1" in
    test)
        setup
        su postgres -c "dropdb --if-exists dental_test"
        load dental_test
        # The test site is a copy of src/ whose connection string names the test database.
        site=/tmp/dental-test-site
        rm -rf "$site" && cp -r src "$site"
        sed -i 's/Database=dental;/Database=dental_test;/' "$site/Web.config"
        serve "$site" 8090
        DENTAL_URL=http://127.0.0.1:8090/frmDentalOrderingMaster.aspx dotnet test tests/Tests.vbproj -nologo
        ;;
    start)
        setup
        load dental
        serve "$ROOT/src" 8080
        echo "Dental Category master: http://127.0.0.1:8080/frmDentalOrderingMaster.aspx"
        wait
        ;;
    *)
        echo "usage: bash run.sh test|start" >&2
        exit 2
        ;;
esac
