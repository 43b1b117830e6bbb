#!/usr/bin/env bash
# Runs "mono ARGS…" so that Mono's SerialPort can open a pseudo-terminal (the stand-in's socat link).
# SerialPort.Open sets DTR and RTS through MonoPosixHelper's set_signal, which a pseudo-terminal
# refuses ("Inappropriate ioctl for device"). A copy of /etc/mono/config, given through MONO_CONFIG,
# maps set_signal to the harmless is_baud_rate_legal; nothing else changes.
config=$(mktemp)
trap 'rm -f "$config"' EXIT
sed 's|<dllmap dll="MonoPosixHelper" \(.*\) */>|<dllmap dll="MonoPosixHelper" \1><dllentry dll="libMonoPosixHelper.so" name="set_signal" target="is_baud_rate_legal"/></dllmap>|' /etc/mono/config >"$config"
MONO_CONFIG=$config mono "$@"
