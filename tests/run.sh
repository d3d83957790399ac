#!/usr/bin/env bash
# Starts the config database (.ci/db: MariaDB with the shipped schema and sample), builds the
# plug-in, the stand-ins and the tests, then runs the tests under Mono and Xvfb.
# Prints one closing line "N passed, N failed"; exits non-zero when the build or a test fails.
set -eo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
# The plug-in's user settings (My.Settings) start from their defaults in each run.
export XDG_DATA_HOME="$PWD/tests/bin/userdata"
rm -rf "$XDG_DATA_HOME"
bash .ci/db
dotnet build tests/TORTERIO.Tests.vbproj -nologo -v q
runner=$(ls -d ~/.nuget/packages/nunit.consolerunner/3.22.0/tools/nunit3-console.exe)
out=$(mktemp)
set +e
xvfb-run -a mono "$runner" tests/bin/Debug/net48/TORTERIO.Tests.dll --inprocess --noresult --workers=1 "$@" 2>&1 | tee "$out"
set -e
summary=$(grep -E "^\s*Test Count:" "$out" | tail -1)
passed=$(sed -E 's/.*Passed: ([0-9]+).*/\1/' <<<"$summary")
failed=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$summary")
echo "${passed:-0} passed, ${failed:-1} failed"
grep -q "Overall result: Passed" "$out"
