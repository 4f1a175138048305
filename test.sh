#!/bin/bash
# Builds and runs the tests under Mono, on the X display in DISPLAY, in a registry and Windows
# folder of their own.
set -e
cd "$(dirname "$0")"
./build.sh
. stubs/env.sh
export MONO_REGISTRY_PATH="$(mktemp -d)" WINDIR="$(mktemp -d)"
runner="$(dotnet nuget locals global-packages -l | sed 's/^[^/]*//')xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
mono "$runner" tests/bin/Debug/net48/CDEjector.Tests.exe -parallel none -noshadow
