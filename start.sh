#!/usr/bin/env bash
# Starts AFGArb under Mono, with an emulated AFG (stubs/Instrument) on one end of a socat
# pseudo-terminal pair; the other end is the serial port to type into Tools > Options.
# Needs a display: run it as `xvfb-run -a ./start.sh` where there is none.
set -e
cd "$(dirname "$0")"
[ -f src/bin/Debug/net48/AFGArb.exe ] || dotnet build AFGArb.sln -nologo -v q
bin=$PWD/src/bin/Debug/net48
dir=$(mktemp -d)
socat pty,raw,echo=0,link="$dir/afg-port" pty,raw,echo=0,link="$dir/afg-instrument" & socat_pid=$!
while [ ! -e "$dir/afg-instrument" ]; do sleep 0.1; done
LD_PRELOAD=$bin/libwinstub.so mono stubs/Instrument/bin/Debug/net48/Instrument.exe afg "$dir/afg-instrument" "${AFG_MODEL:-AFG-3051}" & instrument_pid=$!
trap 'kill $instrument_pid $socat_pid 2>/dev/null' EXIT
echo "Serial port of the emulated AFG, for Tools > Options: $dir/afg-port"
LD_PRELOAD=$bin/libwinstub.so MONO_IOMAP=all mono "$bin/AFGArb.exe"
