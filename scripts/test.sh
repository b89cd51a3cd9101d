#!/usr/bin/env bash
# Builds the program, its stand-ins and the tests, and runs every test under Mono against the
# test database h2162kc_test (on a private Xvfb display when none is set).
set -e
top=$(cd "$(dirname "$0")/.." && pwd)
bash "$top/scripts/dbup.sh" h2162kc_test
# The direct-print test prints to CUPS's printer "PDF" (cups-pdf writes ~/PDF/*.pdf)
pgrep -x cupsd >/dev/null || cupsd
for _ in $(seq 20); do lpstat -r >/dev/null 2>&1 && break; sleep 0.5; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -E -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null
dotnet build "$top/tests/H2162KC.Tests/H2162KC.Tests.vbproj" -nologo -v q
out="$top/tests/H2162KC.Tests/bin/Debug/net48"
run=(mono "$out/xunit.console.exe" "$out/H2162KC.Tests.dll" -noappdomain -parallel none "$@")
export MONO_IOMAP=all
if [ -z "$DISPLAY" ]; then
  xvfb-run -a -s "-screen 0 1024x768x24" "${run[@]}"
else
  "${run[@]}"
fi
