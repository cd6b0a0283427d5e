#!/usr/bin/env bash
# Starts MelbeTec with its stand-ins: an Xvfb display (when DISPLAY is unset), the EEP stand-in
# (stubs/EEP/eep11.sh) and Mono with MONO_IOMAP=all. "stop" ends the EEP stand-in and that Xvfb.
set -euo pipefail
hier="$(cd "$(dirname "$0")" && pwd)"
export EEP_HOME="${EEP_HOME:-$HOME/EEP11}"
export MONO_REGISTRY_PATH="${MONO_REGISTRY_PATH:-$EEP_HOME/registry}"
export MONO_IOMAP=all
exe="$hier/MelbeTec/bin/Debug/net48/MelbeTec.exe"

case "${1:-start}" in
start)
    [ -f "$exe" ] || dotnet build "$hier/MelbeTec.slnx"
    if [ -z "${DISPLAY:-}" ]; then
        Xvfb :99 -screen 0 1600x1000x24 >/dev/null 2>&1 &
        echo $! > "$hier/.xvfb.pid"
        export DISPLAY=:99
        sleep 1
    fi
    bash "$hier/stubs/EEP/eep11.sh" start
    cd "$EEP_HOME"
    exec mono "$exe"
    ;;
stop)
    bash "$hier/stubs/EEP/eep11.sh" stop
    if [ -f "$hier/.xvfb.pid" ]; then kill "$(cat "$hier/.xvfb.pid")" || true; rm -f "$hier/.xvfb.pid"; fi
    ;;
esac
