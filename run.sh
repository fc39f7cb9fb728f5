#!/usr/bin/env bash
# The Patient Record page's commands: install, start, stop, test (see README.md).
set -euo pipefail
ROOT=$(cd "$(dirname "$0")" && pwd)
SRC=$ROOT/src
RUN=${PR_RUN_DIR:-/tmp/patient-record}
PORT=8080
PGVER=$(ls /etc/postgresql 2>/dev/null | sort -n | tail -1 || true)

install() {
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y --no-install-recommends \
        mono-runtime mono-devel libmono-system-web4.0-cil libmono-system-web-extensions4.0-cil \
        libmono-system-drawing4.0-cil libmono-system-web-services4.0-cil \
        libgdiplus mono-fastcgi-server4 nginx postgresql libjs-jquery binutils-mingw-w64-x86-64 cpp
    dotnet restore "$SRC/App.vbproj"
    dotnet restore "$ROOT/tests/Tests.vbproj"
}

load_database() {
    PGVER=$(ls /etc/postgresql | sort -n | tail -1)
    pg_ctlcluster "$PGVER" main start 2>/dev/null 9>&- || true
    for i in $(seq 30); do runuser -u postgres -- pg_isready -q -h 127.0.0.1 && break; sleep 1; done
    runuser -u postgres -- psql -tAc "SELECT 1 FROM pg_roles WHERE rolname = 'hospital'" | grep -q 1 ||
        runuser -u postgres -- psql -q -c "CREATE ROLE hospital LOGIN PASSWORD 'hospital'"
    runuser -u postgres -- psql -q -c "DROP DATABASE IF EXISTS hospital WITH (FORCE)" -c "CREATE DATABASE hospital OWNER hospital"
    local files=("$SRC/Domain/Schema.sql")
    for f in "$SRC"/Domain/*.sql "$ROOT"/stubs/data/*.sql; do [ "$f" = "$SRC/Domain/Schema.sql" ] || files+=("$f"); done
    for f in "${files[@]}"; do
        PGPASSWORD=hospital psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U hospital -d hospital -f "$f" >/dev/null
    done
}

stop() {
    [ -f "$RUN/nginx.pid" ] && nginx -c "$RUN/nginx.conf" -s stop 2>/dev/null || true
    [ -f "$RUN/fastcgi.pid" ] && kill "$(cat "$RUN/fastcgi.pid")" 2>/dev/null || true
    rm -f "$RUN/fastcgi.pid"
    sleep 1
}

start() {
    [ -f "$SRC/bin/App.dll" ] || dotnet build "$SRC/App.vbproj" -nologo -v q
    stop
    load_database
    mkdir -p "$RUN/tmp" "$SRC/Logs" "$SRC/Documents/Temp"
    sed -e "s|@RUN@|$RUN|g" -e "s|@SRC@|$SRC|g" -e "s|@PORT@|$PORT|g" "$ROOT/nginx.conf" > "$RUN/nginx.conf"
    MONO_IOMAP=all nohup fastcgi-mono-server4 /applications=/:"$SRC" /socket=tcp:127.0.0.1:9000 \
        > "$RUN/fastcgi.log" 2>&1 9>&- &
    echo $! > "$RUN/fastcgi.pid"
    nginx -c "$RUN/nginx.conf" 9>&-
    local url="http://127.0.0.1:$PORT/PR/PatientRecord.aspx?pt_no=PT1001&VisitNo=1&DoCode=D1&VisitDate=$(date +%d/%m/%Y)"
    for i in $(seq 60); do curl -sf -o /dev/null "http://127.0.0.1:$PORT/Login.aspx" && break; sleep 1; done
    echo "Open: http://127.0.0.1:$PORT/Login.aspx?UserCode=U1&ReturnUrl=$(printf %s "${url#http://127.0.0.1:$PORT}" | sed -e 's/?/%3F/' -e 's/&/%26/g' -e 's|/|%2F|g' -e 's/=/%3D/g')"
}

run_tests() {
    mkdir -p "$RUN" && exec 9>"$RUN/test.lock" && flock 9
    dotnet build "$SRC/App.vbproj" -nologo -v q
    dotnet build "$ROOT/tests/Tests.vbproj" -nologo -v q
    start
    local rc=0
    # The runner, beside the tests, reads the tests' App.config as its own (the connection string).
    cp "$(dirname "$(ls ~/.nuget/packages/xunit.runner.console/*/tools/net48/xunit.console.exe | tail -1)")"/* "$ROOT/tests/bin/"
    cp "$ROOT/tests/App.config" "$ROOT/tests/bin/xunit.console.exe.config"
    mono "$ROOT/tests/bin/xunit.console.exe" "$ROOT/tests/bin/Tests.dll" -noappdomain "$@" | tee "$RUN/xunit.txt" || rc=$?
    stop
    grep -E "Total: [0-9]+" "$RUN/xunit.txt" | tail -1 | sed -E 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \2 \3 \4/' |
        { read -r total errors failed skipped; echo "tests: $((total - errors - failed - skipped)) passed, $((failed + errors)) failed, $skipped skipped"; }
    return $rc
}

case "${1:-}" in
    install) install ;;
    start) start ;;
    stop) stop ;;
    test) shift; run_tests "$@" ;;
    *) echo "usage: bash run.sh install|start|stop|test [xunit options]"; exit 2 ;;
esac
