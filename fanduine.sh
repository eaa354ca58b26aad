#!/usr/bin/env bash
# bash fanduine.sh test   installs what is missing, builds, and runs all tests under Xvfb
# bash fanduine.sh start  builds and starts the program on the current display
set -euo pipefail
cd "$(dirname "$0")"

packages="mono-runtime mono-devel libmono-system-windows-forms4.0-cil libmono-system-drawing4.0-cil xvfb xauth gcc"
missing=""
for p in $packages; do
    dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"
done
if [ -n "$missing" ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $missing
fi

# The stand-in for the FT232R driver and the chip behind it (stubs/ftd2xx/ftd2xx.c).
gcc -shared -fPIC -O2 -o stubs/ftd2xx/libFTD2XX.DLL.so stubs/ftd2xx/ftd2xx.c
export LD_LIBRARY_PATH="$PWD/stubs/ftd2xx${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
export MONO_IOMAP=all

case "${1:-}" in
test)
    # Mono keeps user.config under XDG_DATA_HOME: the tests get their own.
    XDG_DATA_HOME="$(mktemp -d)" xvfb-run -a dotnet test tests/FanduineW1.Tests
    ;;
start)
    dotnet build src/FanduineW1.vbproj -nologo -v q
    exec mono src/bin/Debug/net48/FanduineW1.exe
    ;;
*)
    echo "usage: bash fanduine.sh test|start" >&2
    exit 2
    ;;
esac
