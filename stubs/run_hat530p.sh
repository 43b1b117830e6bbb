#!/usr/bin/env bash
# Starts the HAT530P program against the stand-in controller (HAT530P_Device with HAT530P.txt)
# on a pseudo-terminal made by socat; the stand-in ends when the window closes.
set -u
here=$(cd "$(dirname "$0")" && pwd)
device=$here/HAT530P_Device/bin/Debug/net48/HAT530P_Device.exe
program=$here/../002_HAT530P/src/bin/Debug/net48/HAT530P.exe
[ -f "$device" ] || dotnet build "$here/HAT530P_Device/HAT530P_Device.vbproj" -nologo -v q || exit 1
[ -f "$program" ] || dotnet build "$here/../002_HAT530P/src/HAT530P.vbproj" -nologo -v q || exit 1
link=$(mktemp -u /tmp/hat530p.XXXXXX)
socat PTY,link="$link",raw,echo=0 EXEC:"mono $device $here/HAT530P_Device/HAT530P.txt" &
socat_pid=$!
trap 'kill $socat_pid 2>/dev/null' EXIT
for _ in $(seq 50); do [ -e "$link" ] && break; sleep 0.1; done
bash "$here/pty-mono.sh" "$program" "$link"
