#!/bin/bash
# Starts Dorvalin under Mono, on Xvfb (a 240x320 screen, as the handheld's) when no display is set.
cd "$(dirname "$0")" || exit 1
[ -f src/bin/Debug/Dorvalin.exe ] || dotnet build src/Dorvalin.vbproj -nologo -v q || exit 1
export MONO_IOMAP=all LANG=it_IT.UTF-8
cd src/bin/Debug || exit 1
if [ -n "$DISPLAY" ]; then
  exec mono Dorvalin.exe
else
  exec xvfb-run -a -s "-screen 0 240x320x24" mono Dorvalin.exe
fi
