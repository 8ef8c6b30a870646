#!/usr/bin/env bash
# Builds both programs and the tests, then runs the tests under Mono with a virtual display.
set -e -o pipefail
cd "$(dirname "$0")"
dotnet build Tests.vbproj -nologo -v q
cd bin/Debug/net48
# libgdiplus can abort natively when Mono's finalizer thread frees GDI+ objects while the UI thread
# draws, and Mono's crash reporter then hangs. So a run is stopped after 15 minutes, and a run that
# ends without xunit's summary is made once more.
for attempt in 1 2; do
    rc=0
    QUATALOR_TEST_ARGS="$*" MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24" timeout -k 10 900 mono QUATALOR.Tests.exe | tee ../../test-results.log || rc=$?
    grep -q "TEST EXECUTION SUMMARY" ../../test-results.log && break
    echo "The test run ended without a summary (exit $rc)."
done
exit $rc
