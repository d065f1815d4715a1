#!/usr/bin/env bash
# Starts the program, under Xvfb where there is no display.
set -e
cd "$(dirname "$0")"
export LANG=pl_PL.UTF-8 MONO_IOMAP=all
bash stubs/setup.sh
dotnet build src -v q -nologo
program=src/bin/Debug/net48/JKImportKBzXLSemSzmal.exe
if [ -n "$DISPLAY" ]; then exec mono $program; else exec xvfb-run -a mono $program; fi
