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
  [ $code -ne 0 ] && rc=1
  t=$(echo "$out" | grep -o 'Total: [0-9]*' | tail -1 | grep -o '[0-9]*'); f=$(echo "$out" | grep -o 'Failed: [0-9]*' | tail -1 | grep -o '[0-9]*')
  passed=$((passed + ${t:-0} - ${f:-0})); failed=$((failed + ${f:-0}))
done
echo "$passed passed, $failed failed"
exit $rc
