#!/usr/bin/env bash
# Starts SK3005: the database stand-in (if not running), a build, then the program with this script's
# arguments as its command line, e.g. ./run.sh 3,,5
set -e
cd "$(dirname "$0")"
bash stubs/db/start.sh
dotnet build src/SK3005.vbproj -nologo -v q
MONO_IOMAP=all exec mono src/bin/Debug/SK3005.exe "$@"
