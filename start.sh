#!/bin/bash
# Starts Dorvalin under Mono; when no display is set, on Xvfb with a 480x640 screen (with no window
# manager the 240x320 forms are not maximized, and the larger screen holds them whole).
cd "$(dirname "$0")" || exit 1
[ -f src/bin/Debug/Dorvalin.exe ] || dotnet build src/Dorvalin.vbproj -nologo -v q || exit 1
export MONO_IOMAP=all LANG=it_IT.UTF-8
cd src/bin/Debug || exit 1
if [ -n "$DISPLAY" ]; then
  exec mono Dorvalin.exe
else
  exec xvfb-run -a -s "-screen 0 480x640x24" mono Dorvalin.exe
fi
