#!/usr/bin/env bash
# Installs what is missing (Debian packages), builds the program with its keyboard stand-in and
# then starts it (`bash run.sh start`), or builds the tests and runs them (`bash run.sh test`).
set -euo pipefail
cd "$(dirname "$0")"
need=""
for p in mono-complete xvfb xauth libgdiplus fonts-noto-cjk fonts-dejavu-core; do
    dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
    apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y $need
fi
export MONO_IOMAP=all FONTCONFIG_FILE="$PWD/src/fonts.conf"
case "${1:-start}" in
    test)
        dotnet build tests/Tests.vbproj
        dotnet build stubs/SKSqRt/SKSqRt.vbproj -o tests/bin/Debug/net48/Parts
        xvfb-run -a mono tests/bin/Debug/net48/xunit.console.exe tests/bin/Debug/net48/Tests.dll ;;
    start)
        dotnet build src/part.vbproj
        dotnet build stubs/SKSqRt/SKSqRt.vbproj -o src/bin/Debug/net48/Parts
        if [ -n "${DISPLAY:-}" ]; then
            mono src/bin/Debug/net48/part.exe
        else
            xvfb-run -a mono src/bin/Debug/net48/part.exe
        fi ;;
esac
