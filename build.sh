#!/usr/bin/env bash
# Builds both parts and the stand-in libraries into bin/; "./build.sh test" then runs all tests.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build 001_SoftwareUpdater/src/SoftwareUpdater.vbproj -nologo -v q
dotnet build 002_Cynodex/src/Cynodex.vbproj -nologo -v q
gcc -shared -fPIC -o bin/libUser32.so stubs/User32.c
gcc -shared -fPIC -o bin/libkernel32.so stubs/kernel32.c
[ "${1:-}" = test ] || exit 0

# Test mode: the tests run as the programs' users run them (Xvfb display, en-GB, backslash paths
# mapped), with HOME a fresh folder so that no earlier data, log or registry (~/.mono) is read.
dotnet build tests/Tests.vbproj -nologo -v q
# The data report's preview and printing need a printer, started here when not yet running.
source stubs/printer.sh
start_printer || true
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
home="$(mktemp -d)"
xml="$home/results.xml"
rc=0
HOME="$home" LANG=en_GB.UTF-8 MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24 -noreset" \
	mono "$runner" tests/bin/Debug/net48/Tests.dll -noappdomain -xml "$xml" || rc=$?
stop_printer
count() { grep -o -m1 "<assembly [^>]* $1=\"[0-9]*\"" "$xml" 2>/dev/null | grep -o '[0-9]*"$' | tr -d '"' || echo 0; }
passed=$(count passed); failed=$(( $(count failed) + $(count errors) ))
[ "$rc" = 0 ] || echo "the test runner exited with $rc" >&2
echo "$passed passed, $failed failed"
[ "$rc" = 0 ] && [ "$failed" = 0 ] && [ "$passed" -gt 0 ] && rm -rf "$home"
