#!/usr/bin/env bash
# Builds PrivaTo and the synthesizer stand-in, plugs in two stand-ins (a T2240 on COM5 and a
# T2220 on COM7) in a port folder of this run's own, starts the program, and unplugs the
# stand-ins when it ends. Needs an X display; under Xvfb set DISPLAY.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build src/PrivaTo.vbproj
dotnet build stubs/SynthStandIn/SynthStandIn.vbproj
export PRIVATO_PORTS=$(mktemp -d)
standin=stubs/SynthStandIn/bin/Debug/net48/SynthStandIn.exe
mono $standin --port COM5 --model 2240 --serial 100001 --firmware "2.50 r4.8" </dev/null &
first=$!
mono $standin --port COM7 --model 2220 --serial 200002 --firmware "2.30 r4.6" --cal 40 </dev/null &
second=$!
trap 'kill $first $second; rm -rf "$PRIVATO_PORTS"' EXIT
while [ ! -e "$PRIVATO_PORTS/COM5.pnp" ] || [ ! -e "$PRIVATO_PORTS/COM7.pnp" ]; do sleep 0.2; done
mono src/bin/Debug/net48/PrivaTo.exe
