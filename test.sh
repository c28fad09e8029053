#!/usr/bin/env bash
# Builds src/, stubs/ and tests/ and runs the tests under Mono and Xvfb, installing the Debian
# packages they need (Mono, Xvfb, SQLCipher) when they are missing.
set -eu
cd "$(dirname "$0")"
need=""
command -v mono >/dev/null || need="$need mono-complete"
command -v xvfb-run >/dev/null || need="$need xvfb xauth"
ldconfig -p | grep -q libsqlcipher.so.0 || need="$need libsqlcipher0"
if [ -n "$need" ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null
fi
export MONO_IOMAP=all
log=$(mktemp)
timeout 1800 xvfb-run -a -s "-screen 0 1024x768x24" dotnet test tests/myCodes.Tests.vbproj "$@" 2>&1 | tee "$log"
rc=${PIPESTATUS[0]}
sed -n 's/.*Failed: *\([0-9]*\), Passed: *\([0-9]*\),.*/\2 passed, \1 failed/p' "$log"
rm -f "$log"
exit $rc
