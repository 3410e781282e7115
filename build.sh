#!/usr/bin/env bash
# Builds both parts and the stand-in libraries into bin/; "./build.sh test" then runs all tests.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build 001_SoftwareUpdater/src/SoftwareUpdater.vbproj -nologo -v q
dotnet build 002_Cynodex/src/Cynodex.vbproj -nologo -v q
gcc -shared -fPIC -o bin/libUser32.so stubs/User32.c
gcc -shared -fPIC -o bin/libkernel32.so stubs/kernel32.c
