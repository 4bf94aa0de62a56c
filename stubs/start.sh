#!/usr/bin/env bash
# Starts the program through the serial bridge with the device stand-ins (not part of the program).
# Makes two pty pairs with socat: the program opens $PORTS/rs485 and $PORTS/gsm, the stand-ins the far
# ends. The data folder is $DATA/BolnicaNew (ProgramData=$DATA); its path must hold no digit.
set -e
here=$(cd "$(dirname "$0")" && pwd)
PORTS=${PORTS:-/tmp/nursecall}
DATA=${DATA:-$HOME/nursecall}
mkdir -p "$PORTS" "$DATA"
dotnet build "$here/Stubs.vbproj" -v q -nologo >/dev/null
bin="$here/bin/Debug/net48"
# Mono always sets RTS, which a pty refuses: set_signal then answers from libc.
sed '0,/<dllmap dll="MonoPosixHelper"/s||<dllmap dll="MonoPosixHelper" os="!windows"><dllentry dll="libc.so.6" name="set_signal" target="abs"/></dllmap>\n&|' /etc/mono/config > "$PORTS/mono.config"
socat pty,raw,echo=0,link="$PORTS/rs485" pty,raw,echo=0,link="$PORTS/rs485-bus" & bus=$!
socat pty,raw,echo=0,link="$PORTS/gsm" pty,raw,echo=0,link="$PORTS/gsm-dialer" & gsm=$!
trap 'kill $bus $gsm $program 2>/dev/null' EXIT
sleep 1
ProgramData="$DATA" MONO_IOMAP=all mono --config "$PORTS/mono.config" "$bin/Stubs.exe" program & program=$!
mono --config "$PORTS/mono.config" "$bin/Stubs.exe" devices "$PORTS/rs485-bus" "$PORTS/gsm-dialer"
