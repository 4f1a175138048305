#!/bin/bash
# Builds the stand-ins of stubs/bin, the program, its Scripting stand-in and the tests.
set -e
cd "$(dirname "$0")"
mkdir -p stubs/bin
for dll in kernel32 winmm; do gcc -shared -fPIC -o stubs/bin/lib$dll.so stubs/$dll.c; done
# Mono names a process after its executable: a copy of mono named CD-Ejector runs the program as
# the process CD-Ejector that the program looks for, as Windows runs CD-Ejector.exe.
cp -u "$(readlink -f "$(command -v mono)")" stubs/bin/CD-Ejector
dotnet build tests/CDEjector.Tests.vbproj -nologo -v quiet
