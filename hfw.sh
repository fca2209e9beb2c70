#!/usr/bin/env bash
# bash hfw.sh start [DATAFILE]: builds HFW and starts it against the device stand-in.
# bash hfw.sh test: builds HFW and its tests and runs them (the tests start the stand-in).
set -euo pipefail
cd "$(dirname "$0")"
export HFW_ROOT=$PWD MONO_IOMAP=all
dotnet build HFW50/HFW50.vbproj -nologo -v q
dotnet build stubs/Device/Device.vbproj -nologo -v q
gcc -shared -fPIC -o bin/ptyshim.so stubs/ptyshim.c -ldl
export LD_PRELOAD=$PWD/bin/ptyshim.so
pids=
trap 'kill $pids 2>/dev/null || true' EXIT
if [ -z "${DISPLAY:-}" ]; then
    Xvfb :77 -screen 0 1280x1024x24 & pids="$pids $!"
    export DISPLAY=:77
    sleep 1
fi
bash stubs/printer.sh >/dev/null 2>&1 || echo "no printer: the print preview will say so"
case "${1:-}" in
start)
    bash stubs/serve.sh "${2:-stubs/Device/hfw50-12v.txt}" bin > bin/device.log & pids="$pids $!"
    sleep 2
    cd bin && mono HFW.exe ;;
test)
    dotnet build tests/HFW.Tests.vbproj -nologo -v q
    cp -n "$HOME"/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/* tests/bin/
    cd tests/bin
    set +e
    mono xunit.console.exe HFW.Tests.dll -parallel none -noshadow | tee tests.log
    rc=${PIPESTATUS[0]}
    pkill -TERM -f "$HFW_ROOT/stubs/serve.sh" || true   # the stand-in the last test started
    sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\).*/\1 \2 \3/p' tests.log |
        awk '{ print $1 - $2 - $3 " passed, " $2 + $3 " failed" }'
    exit $rc ;;
*)
    echo "usage: bash hfw.sh start [DATAFILE] | test" >&2; exit 2 ;;
esac
