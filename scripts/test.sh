#!/bin/bash
# Builds everything and runs the tests: PostgreSQL with the schema, a display (Xvfb) for the forms,
# then xunit's console runner beside the tests, so the program finds INI\ in its startup folder.
set -e
cd "$(dirname "$0")/.."
bash db/setup.sh
if [ -z "$DISPLAY" ]; then
  Xvfb :77 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  trap "kill $! 2>/dev/null" EXIT
  export DISPLAY=:77
  sleep 1
fi
dotnet build SK2146.slnx -nologo -v q
cd tests/SK2146.Tests/bin/Debug/net48
set +e
MONO_IOMAP=all timeout 1200 mono xunit.console.exe SK2146.Tests.dll -noappdomain -noshadow -parallel none | tee /tmp/sk2146-tests.log
rc=${PIPESTATUS[0]}
sed -nE 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \2 \3 \4/p' /tmp/sk2146-tests.log | tail -1 | while read t e f s; do echo "$((t-e-f-s)) passed, $((e+f)) failed, $s skipped"; done
exit $rc
