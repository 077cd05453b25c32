#!/usr/bin/env bash
# Builds the solution and runs the xunit tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build FarmNet.slnx -c Debug -nologo -clp:NoSummary -v:q
export MONO_IOMAP=all
# Mono can hang finalizing a WinForms tray icon while it unloads the test domain, after every test
# has run ("Finalization of domain Tests timed out", no summary), and can crash natively at the
# start (SIGSEGV, no summary): only a run that ended with no failed test and no summary is repeated.
for attempt in 1 2 3 4; do
    log=$(mktemp)
    if xvfb-run -a mono "$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/bin/Debug/Tests.dll -parallel none 2>&1 | tee "$log"; then
        rm -f "$log"; exit 0
    fi
    if grep -q "\[FAIL\]" "$log" || grep -q "TEST EXECUTION SUMMARY" "$log"; then
        rm -f "$log"; exit 1
    fi
    rm -f "$log"
done
exit 1
