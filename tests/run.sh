#!/bin/bash
# Installs what is missing (Mono, Xvfb, gcc, the FTP server), builds Dorvalin with its
# stand-ins and tests, runs the tests under Mono on Xvfb, and ends with "N passed, N failed".
cd "$(dirname "$0")/.." || exit 1
PKGS="mono-runtime mono-devel libmono-system-windows-forms4.0-cil libmono-system-data4.0-cil libmono-sqlite4.0-cil libmono-system-xml-linq4.0-cil libmono-system-io-compression-filesystem4.0-cil xvfb xauth gcc python3-pyftpdlib matchbox-window-manager"
missing=""
for p in $PKGS; do dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"; done
if [ -n "$missing" ]; then
  SUDO=""; [ "$(id -u)" = 0 ] || SUDO=sudo
  $SUDO apt-get update && DEBIAN_FRONTEND=noninteractive $SUDO apt-get install -y $missing || exit 1
fi
dotnet build tests/Dorvalin.Tests.vbproj -nologo -v q || { echo "0 passed, 1 failed"; exit 1; }
# The head office's FTP server on 127.0.0.1:21 (user and password "dorvalin", the shipped INI's),
# root /tmp/DorvalinFTP holding Agenti/<agent>; started here unless one already listens, stopped at the end.
mkdir -p /tmp/DorvalinFTP/Agenti/001
FTPPID=""
if ! (exec 3<>/dev/tcp/127.0.0.1/21) 2>/dev/null; then
  /usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 21 -w -u dorvalin -P dorvalin -d /tmp/DorvalinFTP >/dev/null 2>&1 &
  FTPPID=$!
  for i in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/21) 2>/dev/null && break; sleep 0.1; done
fi
RUNNER="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
# libgdiplus' font code is not thread-safe: a Font finalized on the finalizer thread while the forms
# make fonts once crashed the run (double free in GdipDeleteFont). A large nursery keeps collections
# mid-test rare; Ambiente.NuovoDatabase collects and finalizes with the forms' thread waiting.
export MONO_IOMAP=all LANG=it_IT.UTF-8 MONO_GC_PARAMS=nursery-size=512m
OUT=$(mktemp)
xvfb-run -a -s "-screen 0 480x640x24" mono "$RUNNER" tests/bin/Debug/Dorvalin.Tests.dll -noshadow -parallel none "$@" 2>&1 | tee "$OUT"
total=$(grep -oE "Total: [0-9]+" "$OUT" | tail -1 | grep -oE "[0-9]+")
failed=$(grep -oE "Failed: [0-9]+" "$OUT" | tail -1 | grep -oE "[0-9]+")
errors=$(grep -oE "Errors: [0-9]+" "$OUT" | tail -1 | grep -oE "[0-9]+")
skipped=$(grep -oE "Skipped: [0-9]+" "$OUT" | tail -1 | grep -oE "[0-9]+")
rm -f "$OUT"
[ -n "$FTPPID" ] && kill "$FTPPID"
total=${total:-0}; failed=$(( ${failed:-1} + ${errors:-0} )); skipped=${skipped:-0}
passed=$(( total - failed - skipped )); [ "$passed" -lt 0 ] && passed=0
echo "$passed passed, $failed failed"
[ "$failed" = 0 ] && [ "$total" -gt 0 ]
