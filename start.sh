#!/bin/bash
# Starts CD-Ejector as a user would, with the stand-ins of stubs/: ./start.sh [pref | /u=<ProductCode>]
set -e
cd "$(dirname "$0")"
./build.sh > /dev/null
. stubs/env.sh
export WINDIR="${WINDIR:-/var/tmp/cdejector}" STUB_LOG="${STUB_LOG:-/var/tmp/cdejector/stubs.log}"
mkdir -p "$WINDIR" "${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine/software/microsoft/windows/currentversion/run"
exec CD-Ejector src/bin/Debug/net48/CD-Ejector.exe "$@"
