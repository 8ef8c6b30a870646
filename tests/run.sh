#!/usr/bin/env bash
# Builds both programs and the tests, then runs the tests under Mono with a virtual display.
set -e -o pipefail
cd "$(dirname "$0")"
dotnet build Tests.vbproj -nologo -v q
cd bin/Debug/net48
QUATALOR_TEST_ARGS="$*" MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24" mono QUATALOR.Tests.exe | tee ../../test-results.log
