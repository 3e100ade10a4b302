#!/usr/bin/env bash
# Builds every part and runs every test project (xunit v3 exes) under Mono and Xvfb.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all LANG=en_US.ISO-8859-1 MONO_EXTERNAL_ENCODINGS=utf8
dotnet build GameEngine.slnx -v q -nologo || exit 1
# The controller stand-in's serial port is a pty; this library lets Mono open it (stubs/controller).
gcc -shared -fPIC -o stubs/controller/libptyioctl.so stubs/controller/ptyioctl.c -ldl || exit 1
passed=0; failed=0; rc=0; preload=$PWD/stubs/controller/libptyioctl.so
for exe in tests/*/bin/Debug/net48/*.Tests.exe; do
  out=$(cd "$(dirname "$exe")" && LD_PRELOAD=$preload timeout 900 xvfb-run -a mono "$(basename "$exe")" 2>&1); code=$?
  echo "$out"
  # Judged by the runner's summary: Mono may abort while an exe shuts down after its summary
  # (xunit's exit timer), which gives a non-zero code although every test ran and passed.
  sum=$(echo "$out" | grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*' | tail -1)
  t=$(echo "$sum" | cut -d' ' -f2 | tr -d ,); e=$(echo "$sum" | cut -d' ' -f4 | tr -d ,); f=$(echo "$sum" | cut -d' ' -f6)
  if [ -z "$sum" ]; then echo "$exe: no summary (exit code $code)"; rc=1; f=1; t=1; e=0; fi
  [ $((e + f)) -ne 0 ] && rc=1
  passed=$((passed + t - f - e)); failed=$((failed + f + e))
done
echo "$passed passed, $failed failed"
exit $rc
