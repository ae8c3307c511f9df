#!/usr/bin/env bash
# Installs what is missing, lays the device stand-in, builds the suite and runs its tests under a
# display. Run as root.
set -euo pipefail
cd "$(dirname "$0")"

missing=""
for package in mono-complete xvfb matchbox-window-manager gcab xdotool; do
    dpkg -s "$package" >/dev/null 2>&1 || missing="$missing $package"
done
if [ -n "$missing" ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $missing
fi

sh stubs/device/setup.sh

# A display with a window manager: the screens' Activated and Deactivate arm and stop the scanner.
if [ -z "${DISPLAY:-}" ]; then
    Xvfb :97 -screen 0 1024x768x24 >/dev/null 2>&1 &
    display=$!
    export DISPLAY=:97
    sleep 1
    matchbox-window-manager -use_titlebar no >/dev/null 2>&1 &
    trap 'kill $! $display 2>/dev/null || true' EXIT
fi
export MONO_IOMAP=all

# TechConsole's PROXY pings only from a networked host: as on a Debian install, the tests see this
# machine's name at 127.0.1.1, in a mount namespace of their own (/etc/hosts itself stays as it
# is). The test projects run one at a time, as they share the device stand-in.
hosts=$(mktemp)
printf '127.0.0.1 localhost\n127.0.1.1 %s\n' "$(hostname)" > "$hosts"
unshare -m sh -c "mount --bind $hosts /etc/hosts && dotnet test Suite.slnx -m:1"
