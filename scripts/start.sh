#!/bin/bash
# Starts the program as a user does: PostgreSQL with the schema, the build, then the program under
# Mono on the current display (or on Xvfb :78 when there is none). Arguments go to the program.
set -e
cd "$(dirname "$0")/.."
bash db/setup.sh
dotnet build src/SK2146.vbproj -v q -nologo
if [ -z "$DISPLAY" ]; then
  Xvfb :78 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  export DISPLAY=:78
  sleep 1
fi
cd src/bin/Debug/net48
MONO_IOMAP=all exec mono SK2146.exe "$@"
