#!/usr/bin/env bash
# Installs what the tests need, builds the solution and the stand-ins in stubs/, and runs the
# tests on $DISPLAY, or on an Xvfb display of its own when DISPLAY is not set.
set -euo pipefail
cd "$(dirname "$0")/.."

packages="mono-complete libgdiplus xvfb xdotool x11-utils libx11-dev"
if ! dpkg -s $packages >/dev/null 2>&1; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $packages >/dev/null
fi

dotnet build -nologo -v q
gcc -shared -fPIC -o nettalnotraScreenSaverKURERU/src/bin/Debug/net48/libuser32.so stubs/user32.c -lX11
mkdir -p stubs/bin
gcc -o stubs/bin/preview-pane stubs/preview-pane.c -lX11

if [ -z "${DISPLAY:-}" ]; then
    n=99
    while [ -e /tmp/.X11-unix/X$n ] || [ -e /tmp/.X$n-lock ]; do n=$((n + 1)); done
    Xvfb :$n -screen 0 1024x768x24 -noreset >/dev/null 2>&1 &
    trap "kill $!" EXIT
    export DISPLAY=:$n
    for _ in $(seq 50); do xdpyinfo >/dev/null 2>&1 && break; sleep 0.2; done
fi

# The tests write the program's settings: they get a registry of their own.
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
log=$(mktemp)
status=0
HOME=$(mktemp -d) mono "$runner" tests/bin/Debug/net48/Tests.dll | tee "$log" || status=$?
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$log" |
    { read -r total errors failed skipped; echo "$((total - errors - failed - skipped)) passed, $((errors + failed)) failed"; }
exit $status
