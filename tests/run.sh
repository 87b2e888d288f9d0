#!/usr/bin/env bash
# Builds the program and its tests, starts the test database, and runs the tests under Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
bash db/start.sh tests/data.sql
# The printer is CUPS's PDF printer (Debian's printer-driver-cups-pdf), which writes to $HOME/PDF.
for i in $(seq 20); do
  [ "$(LC_ALL=C lpstat -r 2>/dev/null)" = "scheduler is running" ] && break
  pgrep -x cupsd >/dev/null || /usr/sbin/cupsd || true
  sleep 0.5
done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null
dotnet build tests/MT2501.Tests.vbproj -nologo -v q
cd tests/bin/Debug/net48
# Mono finalizes the forms of a finished program run on its finalizer thread, where a form's Dispose
# can throw; that must not end the test run.
grep -q legacyUnhandled xunit.console.exe.config || sed -i 's#<runtime>#<runtime><legacyUnhandledExceptionPolicy enabled="1" />#' xunit.console.exe.config
set +e
# The display has a window manager, as a user's has: forms are then activated by it, not at once.
# Mono's X input method can crash SendKeys (F12 プリント), so it is turned off, as in the start command.
MONO_IOMAP=all MONO_WINFORMS_XIM_STYLE=disabled xvfb-run -a bash -c 'openbox >/dev/null 2>&1 & sleep 1; exec mono xunit.console.exe MT2501.Tests.dll -noappdomain -parallel none' | tee /tmp/mt2501-tests.log
rc=${PIPESTATUS[0]}
set -e
summary=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' /tmp/mt2501-tests.log | tail -1)
total=$(echo "$summary" | sed 's/Total: \([0-9]*\).*/\1/')
failed=$(echo "$summary" | sed 's/.*Failed: \([0-9]*\).*/\1/')
skipped=$(echo "$summary" | sed 's/.*Skipped: \([0-9]*\).*/\1/')
echo "$((total - failed - skipped)) passed, $failed failed, $skipped skipped"
exit "$rc"
