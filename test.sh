#!/usr/bin/env bash
# Restores and builds everything (stubs, src, tests), then runs the tests under Mono (under Xvfb
# where there is no display) and closes with the line "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
# the VB compiler stand-in that Mono's VB CodeDOM provider starts as "vbnc"
export PATH="$PWD/stubs/vbnc/bin/Debug/net48:$PATH"
# the tests type keys through X (xdotool); Mono's input method context may then point at a closed
# window and crash in Xutf8LookupString: the tests run without an input method
export MONO_WINFORMS_XIM_STYLE=disabled
dotnet build tests/PSP.Tests/PSP.Tests.vbproj -nologo -v q -clp:ErrorsOnly || exit 1
out=tests/PSP.Tests/bin/Debug/net48
# the program finds its Internal folder beside the running exe: the runner runs from the tests' folder
cp ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/* "$out/"
xvfb=(); [[ -z ${DISPLAY:-} ]] && xvfb=(xvfb-run -a -s "-screen 0 1400x1000x24")
# the program keeps its settings and caches under the home folder: the tests get a fresh one.
# Mono's native graphics library (libgdiplus) now and then crashes the whole process while it
# frees a font; a run that ends without results is run again, at most three times. Mono's crash
# report (MERP) can hang such a process instead of ending it: no-gdb-backtrace turns it off.
export MONO_DEBUG=no-gdb-backtrace
xml=$(mktemp --suffix=.xml)
for attempt in 1 2 3; do
  rm -f "$xml"
  home=$(mktemp -d)
  # Mono now and then hangs unloading the tests' domain after the last test (its timer thread,
  # aborted while sorting, raises an exception whose handler waits for that unload): a run that
  # printed its end and then nothing for two minutes is killed, and so run again.
  HOME=$home XDG_DATA_HOME=$home/.local/share XDG_CONFIG_HOME=$home/.config "${xvfb[@]}" mono "$out/xunit.console.exe" "$out/PSP.Tests.dll" -noshadow -xml "$xml" "$@" > >(tee "$home/run.log") 2>&1 &
  runner=$!
  while sleep 5 && kill -0 $runner 2>/dev/null; do
    if grep -q '^  Finished:' "$home/run.log" && [[ $(find "$home/run.log" -mmin +2) ]]; then pkill -KILL -P $runner -x mono || kill -KILL $runner; fi
  done
  wait $runner
  rc=$?
  [[ -s $xml ]] && break
  echo "the test run ended without results (exit code $rc): running it again"
done
count() { grep -o "$1=\"[0-9]*\"" "$xml" | head -1 | tr -dc 0-9; }
[[ -s $xml ]] || exit $rc
echo "$(($(count total) - $(count failed) - $(count skipped))) passed, $(count failed) failed"
# the results decide: a crash of the native library after they were written does not
(( $(count failed) + $(count errors) == 0 ))
