#!/bin/bash
# Starts Dorvalin under Mono. With no display set it runs on Xvfb: a 240x320 screen, as the
# handheld's, with matchbox-window-manager filling it with the form in front (tests/run.sh installs
# it); without that window manager, a 480x640 screen that holds the forms whole.
cd "$(dirname "$0")" || exit 1
[ -f src/bin/Debug/Dorvalin.exe ] || dotnet build src/Dorvalin.vbproj -nologo -v q || exit 1
export MONO_IOMAP=all LANG=it_IT.UTF-8
cd src/bin/Debug || exit 1
if [ -n "$DISPLAY" ]; then
  exec mono Dorvalin.exe
elif command -v matchbox-window-manager >/dev/null; then
  exec xvfb-run -a -s "-screen 0 240x320x24" bash -c 'matchbox-window-manager -use_titlebar no & exec mono Dorvalin.exe'
else
  exec xvfb-run -a -s "-screen 0 480x640x24" mono Dorvalin.exe
fi
