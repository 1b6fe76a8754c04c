#!/bin/bash
# Starts AudioMuxer as a user runs it: builds it and the stand-ins, installs the stand-ins into ~/.config/AudioMuxer,
# then runs the program under Mono on $DISPLAY (or in a virtual display where there is none).
set -e
cd "$(dirname "$0")"
dotnet build stubs/Stubs.vbproj -nologo -v q -o stubs/bin
dotnet build src/AudioMuxer.vbproj -nologo -v q -o src/bin
bash stubs/install.sh stubs/bin
export MONO_IOMAP=all
if [ -n "$DISPLAY" ]; then exec mono src/bin/AudioMuxer.exe; else exec xvfb-run -a mono src/bin/AudioMuxer.exe; fi
