#!/usr/bin/env bash
# JalnoDor on Mono with the stand-ins from stubs/.
#   bash run.sh test                  installs what is missing, builds all, runs the tests
#   bash run.sh start [SHOW|HIDE|DEBUG]   builds and starts the program on the current DISPLAY
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD
build=$root/build
packages=(mono-complete xvfb xauth xclip gcc libx11-dev libxfixes-dev openssl python3)

install() {
    local missing=()
    for p in "${packages[@]}"; do dpkg -s "$p" >/dev/null 2>&1 || missing+=("$p"); done
    if [ ${#missing[@]} -gt 0 ]; then
        apt-get update -q
        DEBIAN_FRONTEND=noninteractive apt-get install -y -q "${missing[@]}"
    fi
}

compile() {
    mkdir -p "$build/stubs"
    gcc -shared -fPIC -O2 -o "$build/stubs/libuser32.so" stubs/user32.c -lX11 -lXfixes -lpthread
    gcc -shared -fPIC -O2 -o "$build/stubs/preload.so" stubs/preload.c -ldl
    dotnet build "$1" -nologo -v q
}

# The stub server answers for the .example hosts, which preload.so maps to this machine.
start_server() {
    export JALNODOR_STUB_DIR=$build/stub-data
    export JALNODOR_BROWSER=$root/stubs/browser.py
    export JALNODOR_BROWSER_LOG=${JALNODOR_BROWSER_LOG:-$build/browser.log}
    python3 stubs/server.py 2>>"$build/server.log" &
    server_pid=$!
    trap 'kill $server_pid 2>/dev/null || true' EXIT
    for _ in $(seq 100); do
        [ -f "$JALNODOR_STUB_DIR/cert.pem" ] && (: </dev/tcp/127.0.0.1/443) 2>/dev/null && break
        sleep 0.1
    done
    cert-sync --quiet --user "$JALNODOR_STUB_DIR/cert.pem" >/dev/null
    # Windows always has the Run key that InitApplication opens; Mono's registry starts without it.
    mkdir -p ~/.mono/registry/CurrentUser/software/microsoft/windows/currentversion/run
    export LD_LIBRARY_PATH=$build/stubs LD_PRELOAD=$build/stubs/preload.so
}

case "${1:-}" in
test)
    install
    [ -n "${DISPLAY:-}" ] || exec xvfb-run -a -s "-screen 0 1280x1024x24" bash "$0" "$@"
    compile tests/JalnoDor.Tests.vbproj
    data=$(mktemp -d)
    export JALNODOR_SERVER_LOG=$build/server.log JALNODOR_BROWSER_LOG=$data/browser.log XDG_DATA_HOME=$data/data
    : >"$build/server.log"
    start_server
    status=0
    mono "$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
        tests/bin/Debug/net48/JalnoDor.Tests.dll -parallel none -noshadow "${@:2}" || status=$?
    rm -rf "$data"
    exit $status
    ;;
start)
    shift
    compile src/JalnoDor.vbproj
    start_server
    mono src/bin/Debug/net48/JalnoDor.exe "$@"
    ;;
*)
    sed -n '2,4p' "$0"
    exit 2
    ;;
esac
