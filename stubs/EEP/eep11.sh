#!/usr/bin/env bash
# Stand-in for the railway simulator EEP 11, which is not rebuilt here. "start" gives MelbeTec
# what it looks for at start: an EEP folder in $EEP_HOME (a copy of stubs/EEP/EEP11: Tool
# strips, Resourcen/categories/Models.db, the demo layout Resourcen/ANLAGEN/DEMO.ANL3, TELLAVEL/),
# the registry values EepInstallLocator.Starten(11) reads (Mono's machine registry under
# $MONO_REGISTRY_PATH), and a running process named EEP11. "stop" ends that process only.
# LastAnl is relative to $EEP_HOME and reaches the layout through the link RESOURCEN: MelbeTec
# upper-cases it and Mono does not fold case, so MelbeTec runs in $EEP_HOME (see melbetec.sh).
set -euo pipefail
hier="$(cd "$(dirname "$0")" && pwd)"
EEP_HOME="${EEP_HOME:-$HOME/EEP11}"
MONO_REGISTRY_PATH="${MONO_REGISTRY_PATH:-$EEP_HOME/registry}"

case "${1:-}" in
start)
    mkdir -p "$EEP_HOME/TELLAVEL"
    cp -r "$hier/EEP11/." "$EEP_HOME/"
    ln -sfn Resourcen "$EEP_HOME/RESOURCEN"
    schluessel="$MONO_REGISTRY_PATH/LocalMachine/software/trend/eep 11.00/eexp"
    mkdir -p "$schluessel"
    cat > "$schluessel/values.xml" <<EOF
<values>
<value name="Directory" type="string">$EEP_HOME</value>
<value name="ResBase" type="string">$EEP_HOME/Resourcen</value>
<value name="LastAnl" type="string">RESOURCEN/ANLAGEN/DEMO.ANL3</value>
<value name="CtrlWindow" type="string">1</value>
<value name="Scan" type="string">0</value>
<value name="Version" type="int">720896</value>
</values>
EOF
    if ! pgrep -x EEP11 >/dev/null; then
        cp "$(command -v sleep)" "$EEP_HOME/EEP11"
        # The wrapping shell reaps EEP11 when it is stopped, so no zombie named EEP11 remains.
        nohup bash -c '"$0" infinity; true' "$EEP_HOME/EEP11" >/dev/null 2>&1 &
    fi
    # Returns once EEP11 runs, so that a "stop" right after it finds the process to end.
    until pgrep -x EEP11 >/dev/null; do sleep 0.1; done
    ;;
stop)
    pkill -x EEP11 || true
    while pgrep -x EEP11 >/dev/null; do sleep 0.1; done
    ;;
*)
    echo "usage: $0 start|stop" >&2
    exit 2
    ;;
esac
