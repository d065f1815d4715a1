#!/usr/bin/env bash
# Installs what is missing, loads stubs/optima.sql afresh into PostgreSQL, builds, and runs the
# tests under Xvfb.
set -e
cd "$(dirname "$0")"
export LANG=pl_PL.UTF-8 MONO_IOMAP=all
bash stubs/setup.sh reset
dotnet build tests -v q -nologo
cd tests/bin/Debug/net48
xvfb-run -a mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe Tests.dll -parallel none
