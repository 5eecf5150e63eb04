#!/usr/bin/env bash
# Builds and runs the tests: starts the page with start.sh, runs the NUnit tests against it
# under Mono, then stops what it started. The tests empty the sites table first.
# --inprocess: the runner's separate agent process once lost its remoting connection at the end
# of a run (exit 156).
set -euo pipefail
root=$(cd "$(dirname "$0")" && pwd)
"$root/start.sh"
trap '"$root/stop.sh"' EXIT
dotnet build "$root/tests/Tests.vbproj" -nologo -v q
cd "$root/tests/bin/Debug/net48"
status=0
mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/nunit.consolerunner/3.16.3/tools/nunit3-console.exe" Tests.dll --inprocess --result="$root/.run/TestResult.xml" || status=$?
sed -n 's/.*<test-run [^>]* passed="\([0-9]*\)" failed="\([0-9]*\)".*/\1 passed, \2 failed/p' "$root/.run/TestResult.xml"
exit $status
