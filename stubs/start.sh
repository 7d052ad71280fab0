#!/bin/sh
# Stand-in for starting the program on Windows: runs the built program under Mono from its
# output folder. MONO_IOMAP=all lets the program's backslash paths work, and maps "C:\" to the
# folder "C:" beside the exe, which stands in for drive C: and is made when missing. Mono has no
# drive "c:" for Form1_Load's drive-size estimate, so before a first start the number of entries
# under that folder is written to FileCount.ini instead.
cd "$(dirname "$0")/../src/bin/Debug/net48" || exit 1
mkdir -p C:
if [ ! -f FileCount.ini ]; then
    find C: -mindepth 1 | wc -l > FileCount.ini
fi
MONO_IOMAP=all exec mono CaptureApplication.exe "$@"
