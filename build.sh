#!/bin/bash
# ./build.sh          builds everything
# ./build.sh start    builds, then serves the example site and the service replacement on
#                     http://localhost:8080/ until stopped (Ctrl-C)
# ./build.sh test     builds, starts the servers, runs all tests and stops the servers
set -e
cd "$(dirname "$0")"
ROOT=$PWD
RUN=$ROOT/.run
SITE=$ROOT/example/site

dotnet build VitalFactorsPortal.sln
# The web host loads the web parts' assemblies from bin/ and their views from /VitalFactorsPortalWP/.
mkdir -p "$SITE/bin" "$SITE/VitalFactorsPortalWP"
cp VitalFactorsPortal.WebParts/bin/Debug/net48/*.dll "$SITE/bin/"
cp VitalFactorsPortal.WebParts/*.ascx "$SITE/VitalFactorsPortalWP/"

start_servers() {
    mkdir -p "$RUN/tmp"
    cat > "$RUN/nginx.conf" <<CONF
worker_processes 1;
error_log $RUN/nginx-error.log;
pid $RUN/nginx.pid;
events { worker_connections 64; }
http {
    access_log off;
    client_body_temp_path $RUN/tmp/body;
    fastcgi_temp_path $RUN/tmp/fastcgi;
    proxy_temp_path $RUN/tmp/proxy;
    uwsgi_temp_path $RUN/tmp/uwsgi;
    scgi_temp_path $RUN/tmp/scgi;
    server {
        listen 127.0.0.1:8080;
        root $SITE;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:9123;
        }
    }
}
CONF
    fastcgi-mono-server4 /applications=/:$SITE,/VFP:$ROOT/stubs/VitalFactorsPortalWS /socket=tcp:127.0.0.1:9123 > "$RUN/fastcgi.log" 2>&1 &
    FASTCGI=$!
    nginx -p "$RUN" -c "$RUN/nginx.conf" -g "daemon off;" &
    NGINX=$!
    trap stop_servers EXIT
    trap "exit 130" INT TERM
    for i in $(seq 60); do
        curl -sf -o /dev/null "http://localhost:8080/VFP/VitalFactorsPortalWS.asmx" && return
        sleep 1
    done
    echo "the servers did not start; see $RUN" >&2
    exit 1
}

stop_servers() {
    kill $NGINX $FASTCGI 2>/dev/null || true
}

case "$1" in
    start)
        start_servers
        echo "Web parts:   http://localhost:8080/?login=jsmith"
        echo "Web service: http://localhost:8080/VFP/VitalFactorsPortalWS.asmx"
        wait ;;
    test)
        cp tests/site/NoUrl.aspx "$SITE/"
        start_servers
        dotnet test VitalFactorsPortal.sln --no-build ;;
esac
