#!/usr/bin/env bash
# Starts MelreVel here: FTP server (user melrevel, password melrevel) and web server
# (http://127.0.0.1:8080/) on the same folder, the stand-ins, then the program under Mono.
set -e
source "$(dirname "$0")/common.sh"
build_stubs
point_ftp_host
mkdir -p "$FTP_ROOT/www.mysite.example" "$HOME/Desktop"
start_ftp_server
/usr/bin/python3 -m http.server 8080 --bind 127.0.0.1 --directory "$FTP_ROOT" >/tmp/melrevel-web.log 2>&1 &
WEB_PID=$!
trap 'kill $FTP_PID $WEB_PID $XVFB_PID 2>/dev/null' EXIT
dotnet build "$ROOT/src/MelreVel.vbproj" -nologo -v q
start_display
mono "$ROOT/src/bin/Debug/net48/MelreVel.exe"
