#!/usr/bin/env bash
# Builds the launcher with its stand-ins from stubs/ and the update server's data, then "test" runs
# the tests and "start" starts the launcher with the update server stand-in, each under Mono (and
# under Xvfb when there is no DISPLAY).
set -euo pipefail
cd "$(dirname "$0")"
for project in tests/Launcher.Tests stubs/WScript; do dotnet build $project -nologo -v q; done
python3 stubs/server/make_data.py
# Mono trusts the update server stand-in's certificate from its user store, named by subject hash.
trust=~/.config/.mono/new-certs/Trust; mkdir -p $trust
cp stubs/server/tls/cert.pem $trust/$(openssl x509 -hash -noout -in stubs/server/tls/cert.pem).0
mkdir -p stubs/kernel32/bin stubs/user32/bin
gcc -shared -fPIC -Wall -o stubs/kernel32/bin/libkernel32.so stubs/kernel32/kernel32.c
gcc -shared -fPIC -Wall -o stubs/user32/bin/libuser32.so stubs/user32/user32.c
for out in src/bin/Debug/net48 tests/Launcher.Tests/bin/Debug/net48; do
    cp stubs/WScript/bin/Debug/net48/WScript.dll stubs/user32/bin/libuser32.so $out/
done
export MONO_IOMAP=all LD_PRELOAD=$PWD/stubs/kernel32/bin/libkernel32.so MONO_REGISTRY_PATH=$PWD/stubs/registry
pids=()
trap 'kill ${pids[@]} 2>/dev/null || true' EXIT
# -noreset: Xvfb otherwise resets when its first client leaves, and the tests' first window fails to open.
if [ -z "${DISPLAY:-}" ]; then
    exec 4< <(Xvfb -displayfd 1 -noreset -screen 0 1024x768x24 2>/dev/null); pids+=($!)
    read -r n <&4; export DISPLAY=:$n
fi
case "${1:-}" in
    test) mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
              tests/Launcher.Tests/bin/Debug/net48/Launcher.Tests.dll -parallel none -noshadow ;;
    start) exec 3< <(python3 stubs/server/server.py stubs/server/data); pids+=($!)
           read -r port <&3; cat <&3 &
           http_proxy=http://127.0.0.1:$port mono src/bin/Debug/net48/Launcher.exe ;;
    *) echo "usage: bash run.sh test|start" >&2; exit 2 ;;
esac
