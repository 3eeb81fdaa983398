#!/usr/bin/env bash
# Builds the program and its tests, then runs the tests under Xvfb on a fresh install: in a private mount namespace
# the machine's root is overlaid by a throwaway layer (the program keeps its use-count file in /), HOME is new and
# empty (registry and settings), and all of it is dropped afterwards. Prints "N passed, N failed".
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/SimuNCLathe2009.Tests.vbproj -nologo -v q
runner=$(echo ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
tests=$PWD/tests/bin/Debug/net48/SimuNCLathe2009.Tests.dll
display=:$((90 + RANDOM % 100))
Xvfb "$display" -screen 0 1280x1024x24 >/dev/null 2>&1 &
xvfb=$!
trap 'kill $xvfb 2>/dev/null || true' EXIT
sleep 2
box=$(mktemp -d)
set +e
unshare -m bash -c '
  set -e
  box=$1; shift
  mount -t tmpfs tmpfs "$box"
  mkdir -p "$box/upper" "$box/work" "$box/root" "$box/home"
  mount -t overlay overlay -o lowerdir=/,upperdir="$box/upper",workdir="$box/work" "$box/root"
  for d in proc sys dev tmp; do mount --rbind "/$d" "$box/root/$d"; done
  rm -f "$box/root/simnc11.log" "$box/root/simunc.log"
  exec chroot "$box/root" env HOME="$box/home" DISPLAY="$1" MONO_IOMAP=all mono "$2" "$3" -noshadow -noappdomain
' sandbox "$box" "$display" "$runner" "$tests" 2>&1 | tee "$box.log"
status=${PIPESTATUS[0]}
set -e
rmdir "$box" 2>/dev/null || true
line=$(grep -E '^=== TEST EXECUTION SUMMARY ===' -A3 "$box.log" | grep -E 'Total: ' | tail -1)
rm -f "$box.log"
[ -n "$line" ] || { echo "0 passed, 1 failed"; exit 1; }
total=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/')
failed=$(echo "$line" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
skipped=$(echo "$line" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
echo "$((total - failed - skipped)) passed, $failed failed"
[ "$status" -eq 0 ] && [ -n "$line" ] && [ "$failed" -eq 0 ]
