#!/usr/bin/env bash
# Builds the program and its tests, and runs the tests on a virtual display.
set -euo pipefail
cd "$(dirname "$0")"
. ./deps.sh
dotnet build tests -c Release -nologo -v q -clp:ErrorsOnly
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
cd tests/bin/Release/net48
set +e
MONO_IOMAP=all xvfb-run -a -s "-screen 0 1600x1000x24" \
    mono "$runner" UnicodeGaiji2MJCharacter100.Tests.dll -noappdomain -parallel none 2>&1 | tee /tmp/unicodegaiji-tests.log
rc=${PIPESTATUS[0]}
set -e
summary=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*' /tmp/unicodegaiji-tests.log | tail -1)
read -r total errors failed <<<"$(echo "$summary" | tr -dc '0-9 ' | tr -s ' ')"
echo "tests: $(( ${total:-0} - ${failed:-0} - ${errors:-0} )) passed, $(( ${failed:-0} + ${errors:-0} )) failed"
[ -n "$summary" ] && [ "$rc" -eq 0 ]
