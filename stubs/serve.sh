#!/bin/bash
# Stand-in for the module's two links: serve.sh DATAFILE WORKDIR
# Makes two socat pty pairs, WORKDIR/COM1 and WORKDIR/USB for HFW (the other ends,
# WORKDIR/.COM1.dev and WORKDIR/.USB.dev, for the device), and runs bin/Device.exe on them until
# stopped (Ctrl-C or kill); requests served go to stdout.
# Build first: dotnet build stubs/Device/Device.vbproj
#              gcc -shared -fPIC -o bin/ptyshim.so stubs/ptyshim.c -ldl   (HFW runs with LD_PRELOAD of it)
data=$(realpath "$1") && dir=$(realpath "$2") || exit 1
bin=$(cd "$(dirname "$0")/../bin" && pwd)
pids=
trap 'kill $pids 2>/dev/null' EXIT
trap 'exit 1' INT TERM
for l in COM1 USB; do
    rm -f "$dir/$l" "$dir/.$l.dev"
    socat pty,raw,echo=0,link="$dir/$l" pty,raw,echo=0,link="$dir/.$l.dev" & pids="$pids $!"
done
for i in $(seq 50); do [ -e "$dir/.COM1.dev" ] && [ -e "$dir/.USB.dev" ] && break; sleep 0.1; done
mono "$bin/Device.exe" "$data" "$dir/.COM1.dev" "$dir/.USB.dev" & dev=$!
pids="$pids $dev"
wait $dev
