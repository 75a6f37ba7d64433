#!/usr/bin/env bash
# Builds the launcher with its stand-ins from stubs/, then "test" runs the tests and "start" starts
# the launcher, each under Mono (and under Xvfb when there is no DISPLAY).
set -euo pipefail
cd "$(dirname "$0")"
for project in tests/Launcher.Tests stubs/WScript; do dotnet build $project -nologo -v q; done
mkdir -p stubs/kernel32/bin
gcc -shared -fPIC -Wall -o stubs/kernel32/bin/libkernel32.so stubs/kernel32/kernel32.c
for out in src/bin/Debug/net48 tests/Launcher.Tests/bin/Debug/net48; do
    cp stubs/WScript/bin/Debug/net48/WScript.dll $out/
done
export MONO_IOMAP=all LD_PRELOAD=$PWD/stubs/kernel32/bin/libkernel32.so MONO_REGISTRY_PATH=$PWD/stubs/registry
if [ -z "${DISPLAY:-}" ]; then
    n=99; while [ -e /tmp/.X$n-lock ]; do n=$((n + 1)); done
    Xvfb :$n -screen 0 1024x768x24 >/dev/null 2>&1 & trap "kill $!" EXIT
    export DISPLAY=:$n; sleep 1
fi
case "${1:-}" in
    test) mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
              tests/Launcher.Tests/bin/Debug/net48/Launcher.Tests.dll -parallel none ;;
    start) mono src/bin/Debug/net48/Launcher.exe ;;
    *) echo "usage: bash run.sh test|start" >&2; exit 2 ;;
esac
