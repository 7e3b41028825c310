#!/bin/bash
# Builds everything and runs the tests: PostgreSQL with the schema, a display (Xvfb) for the forms.
set -e
cd "$(dirname "$0")/.."
bash db/setup.sh
if [ -z "$DISPLAY" ]; then
  Xvfb :77 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  trap "kill $! 2>/dev/null" EXIT
  export DISPLAY=:77
  sleep 1
fi
export MONO_IOMAP=all
dotnet test SK2146.slnx
