#!/bin/bash
# Builds the program, the stand-ins and the tests, then runs all tests under Mono, in a display of their own
# and with a HOME of their own (the stand-ins are installed there), so that no user's settings are touched.
set -e
cd "$(dirname "$0")/.."
dotnet build stubs/Stubs.vbproj -nologo -v q -o stubs/bin
dotnet build tests/AudioMuxer.Tests.vbproj -nologo -v q -o tests/bin
RUNNER="$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3" -name xunit.console.exe -path '*net472*' | head -1)"
export HOME="$(mktemp -d)"
trap 'rm -rf "$HOME"' EXIT
# a user's HOME has a Desktop folder: Mono's file dialogs fall back to it when their last folder is gone
mkdir -p "$HOME/Desktop"
bash stubs/install.sh stubs/bin
set +e
MONO_IOMAP=all timeout 2400 xvfb-run -a mono "$RUNNER" tests/bin/AudioMuxer.Tests.dll -noshadow -parallel none "$@" | tee "$HOME/xunit.out"
rc=${PIPESTATUS[0]}
total=$(grep -oE 'Total: [0-9]+' "$HOME/xunit.out" | tail -1 | grep -oE '[0-9]+')
failed=$(grep -oE 'Failed: [0-9]+' "$HOME/xunit.out" | tail -1 | grep -oE '[0-9]+')
errors=$(grep -oE 'Errors: [0-9]+' "$HOME/xunit.out" | tail -1 | grep -oE '[0-9]+')
echo "$(( ${total:-0} - ${failed:-0} )) passed, $(( ${failed:-0} + ${errors:-0} )) failed"
exit $rc
