#!/bin/sh
# Builds the program and its tests, then runs each test under Mono and Xvfb in a process of its
# own, with a home and a registry of its own (Mono reads both once a process).
set -e
cd "$(dirname "$0")"
if [ -z "$DISPLAY" ]; then
    dotnet build Tests.vbproj -nologo -v q
    exec xvfb-run -a sh run.sh
fi
cd bin/Debug/net48
passed=0
failed=0
for test in $(grep -h -A1 '<Fact>' ../../../*.vb | sed -n 's/.*Public Sub \([A-Za-z0-9_]*\)().*/\1/p'); do
    HOME=$(mktemp -d)
    if HOME=$HOME MONO_REGISTRY_PATH="$HOME/machine" MONO_IOMAP=all mono xunit.console.exe Tests.dll \
        -noappdomain -parallel none -nologo -method "*.$test"; then
        passed=$((passed + 1))
    else
        failed=$((failed + 1))
    fi
    rm -rf "$HOME"
done
echo "$passed passed, $failed failed"
[ "$failed" = 0 ]
