# Shared by scripts/test.sh and scripts/start.sh: sourced, not run.
# Builds the native stand-ins, points the FTP host at this machine and starts the servers.
ROOT=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)
NATIVE="$ROOT/stubs/native/bin"
FTP_ROOT=${MELREVEL_FTP_ROOT:-/tmp/melrevel-ftp}
export MELREVEL_FTP_ROOT=$FTP_ROOT MONO_IOMAP=all LD_LIBRARY_PATH="$NATIVE${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"

build_stubs() {
    mkdir -p "$NATIVE"
    for lib in shell32.dll shlwapi.dll libuser32.so user32.DLL user32.dll kernel32.dll; do
        gcc -shared -fPIC -O2 -o "$NATIVE/$lib" "$ROOT/stubs/native/winapi.c" -l:libgdiplus.so.0 || return 1
    done
}

point_ftp_host() {
    grep -q 'ftp.hosting-server.example' /etc/hosts || echo '127.0.0.1 ftp.hosting-server.example' >> /etc/hosts
}

start_ftp_server() {
    mkdir -p "$FTP_ROOT"
    /usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 21 -u melrevel -P melrevel -d "$FTP_ROOT" -w >/tmp/melrevel-ftp.log 2>&1 &
    FTP_PID=$!
    for _ in $(seq 50); do (echo > /dev/tcp/127.0.0.1/21) 2>/dev/null && return 0; sleep 0.2; done
    echo "FTP server did not start" >&2; return 1
}

start_display() {
    [ -n "$DISPLAY" ] && return 0
    Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 &
    XVFB_PID=$!
    export DISPLAY=:99
    sleep 1
}
