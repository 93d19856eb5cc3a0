#!/usr/bin/env bash
# Builds everything and runs all tests, with the stand-ins, a display and the FTP server they need.
set -e
source "$(dirname "$0")/common.sh"
build_stubs
point_ftp_host
start_display
start_ftp_server
trap 'kill $FTP_PID $XVFB_PID 2>/dev/null' EXIT
timeout 1200 dotnet test "$ROOT/tests/MelreVel.Tests/MelreVel.Tests.vbproj" -nologo "$@"
