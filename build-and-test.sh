#!/usr/bin/env bash
# Builds the solution and runs the xunit tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build FarmNet.slnx -c Debug -nologo -clp:NoSummary -v:q
export MONO_IOMAP=all
# Mono's crash handler forks gdb, which hangs when libgdiplus aborts inside free() (the malloc lock
# stays held): without it a native crash ends the run at once.
export MONO_DEBUG=no-gdb-backtrace
log=$(mktemp)
skip=()
for attempt in 1 2 3; do
    if timeout -k 30 3000 xvfb-run -a mono "$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/bin/Debug/Tests.dll -parallel none -verbose "${skip[@]}" 2>&1 | tee -a "$log"; then
        exit 0
    fi
    # A failed test, or a run that ended with its summary, fails.
    if grep -q "\[FAIL\]" "$log" || grep -q "TEST EXECUTION SUMMARY" "$log"; then
        exit 1
    fi
    # Mono ended natively with no summary (libgdiplus' double free finalizing a font, "double free
    # or corruption" in GdipDeleteFont), or the run's 3000 s ran out: the tests that had not finished
    # run again.
    crashed=$(sed -n 's/^ *\(Tests\.[^( ]*\).* \[STARTING\]$/\1/p' "$log" | tail -n 1)
    skip=()
    for t in $(sed -n 's/^ *\(Tests\.[^( ]*\).* \[FINISHED\].*/\1/p' "$log" | sort -u); do
        [ "$t" = "$crashed" ] || skip+=(-nomethod "$t")
    done
    echo "The run ended with no summary during $crashed (attempt $attempt); running the tests that had not finished"
done
exit 1
