#!/usr/bin/env bash
# Builds everything (the library, the program, the stand-ins in stubs/ and the test projects)
# and runs every test assembly under Mono on a virtual display. Ends with "N passed, N failed".
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
RUNNER="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
passed=0; failed=0; status=0
for proj in tests/*/*.csproj tests/*/*.vbproj; do
    [ -f "$proj" ] || continue
    if ! dotnet build "$proj" -nologo -v q; then
        echo "build failed: $proj"; failed=$((failed + 1)); status=1; continue
    fi
    name=$(basename "${proj%.*}")
    dll="$(dirname "$proj")/bin/Debug/net48/$name.dll"
    log=$(mktemp)
    (cd "$(dirname "$dll")" && xvfb-run -a mono "$RUNNER" "$name.dll") 2>&1 | tee "$log"
    line=$(grep -E "^\s+$name\s+Total:" "$log" | tail -1)
    if [ -z "$line" ]; then
        echo "no results: $name"; failed=$((failed + 1)); status=1; continue
    fi
    total=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/')
    errors=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
    fail=$(echo "$line" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
    skip=$(echo "$line" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
    passed=$((passed + total - fail - skip))
    failed=$((failed + fail + errors))
    rm -f "$log"
done
[ "$failed" -eq 0 ] || status=1
echo "$passed passed, $failed failed"
exit $status
