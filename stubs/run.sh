#!/bin/bash
# Runs a command among the stand-ins for the Windows hosts that TelraLin talks to: the setup server
# (python3 http.server on 127.0.0.1), Windows' registry (Mono's store, a copy of stubs/registry), the
# Access Runtime installers, the OBVOVIO setup and MS Access (stubs/standin), the browser (stubs/browser.sh).
# Starts Xvfb where DISPLAY is unset. Usage: bash stubs/run.sh COMMAND...
set -e
stubs=$(cd "$(dirname "$0")" && pwd)
dotnet build "$stubs/standin" -nologo -v q
standin=$stubs/standin/bin/Debug/net48/StandIn.exe

scratch=$(mktemp -d)
echo "scratch folder: $scratch" >&2
mkdir -p "$scratch/www/downloads/32Bit" "$scratch/www/downloads/64Bit" "$scratch/Temp" "$scratch/bin/https:/www.setup-server.example/support"
for file in 32Bit/accessruntime_4288-1001_x86_de-de.exe 32Bit/setup32.exe 64Bit/accessruntime_4288-1001_x64_de-de.exe 64Bit/setup64.exe; do
    cp "$standin" "$scratch/www/downloads/$file"
done
cp -r "$stubs/registry" "$scratch/registry"
install -m 755 "$stubs/browser.sh" "$scratch/bin/https:/www.setup-server.example/support/faq"

port=$(python3 -c 'import socket; s = socket.socket(); s.bind(("127.0.0.1", 0)); print(s.getsockname()[1])')
python3 -m http.server --bind 127.0.0.1 "$port" --directory "$scratch/www" >/dev/null 2>&1 &
pids=$!
trap 'kill $pids' EXIT
if [ -z "${DISPLAY:-}" ]; then
    Xvfb -displayfd 3 -screen 0 1024x768x24 3>"$scratch/display" >/dev/null 2>&1 &
    pids="$pids $!"
    until [ -s "$scratch/display" ]; do sleep 0.1; done
    export DISPLAY=:$(cat "$scratch/display")
fi
until (echo > "/dev/tcp/127.0.0.1/$port") 2>/dev/null; do sleep 0.1; done

export MONO_IOMAP=all MONO_REGISTRY_PATH="$scratch/registry" Temp="$scratch/Temp" PATH="$scratch/bin:$PATH"
export SETUP_SERVER="http://127.0.0.1:$port"
"$@"
