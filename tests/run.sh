#!/bin/sh
# Builds the program and its tests, then runs the tests under Mono and Xvfb, with a home and a
# registry of their own.
set -e
cd "$(dirname "$0")"
dotnet build Tests.vbproj -nologo -v q
HOME=$(mktemp -d)
export HOME MONO_REGISTRY_PATH="$HOME/machine" MONO_IOMAP=all
xvfb-run -a mono bin/Debug/net48/xunit.console.exe bin/Debug/net48/Tests.dll -noappdomain
