#!/usr/bin/env bash
# Builds the program if needed and starts it under Mono (under Xvfb where there is no display).
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
# the VB compiler stand-in that Mono's VB CodeDOM provider starts as "vbnc"
export PATH="$PWD/stubs/vbnc/bin/Debug/net48:$PATH"
out=src/bin/Debug/net48
[[ -f $out/PSP.exe ]] || dotnet build src/PSP.vbproj -nologo -v q -clp:ErrorsOnly
xvfb=(); [[ -z ${DISPLAY:-} ]] && xvfb=(xvfb-run -a -s "-screen 0 1400x1000x24")
exec "${xvfb[@]}" mono "$out/PSP.exe" "$@"
