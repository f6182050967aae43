#!/usr/bin/env bash
# Builds the program and its tests, then runs the tests under Mono and Xvfb.
set -eu
cd "$(dirname "$0")/.."
dotnet build tests/MELTADOR.Tests -nologo -v q
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
export MONO_IOMAP=all
rm -f tests/results.xml
set +e
xvfb-run -a mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  tests/MELTADOR.Tests/bin/Debug/net48/MELTADOR.Tests.dll -noshadow -parallel none -xml tests/results.xml "$@" 2>&1 |
  grep -v -e '^  at ' -e 'ThreadAbortException' -e 'Finalization of domain' -e 'NullReferenceException: Object reference not set to an instance of an object$'
set -e
[ -f tests/results.xml ] || { echo "no test results"; exit 1; }
line=$(grep -o '<assembly [^>]*>' tests/results.xml)
passed=$(echo "$line" | sed 's/.* passed="\([0-9]*\)".*/\1/')
failed=$(echo "$line" | sed 's/.* failed="\([0-9]*\)".*/\1/')
errors=$(echo "$line" | sed 's/.* errors="\([0-9]*\)".*/\1/')
echo "$passed passed, $failed failed"
[ "$failed" = 0 ] && [ "$errors" = 0 ] && [ "$passed" -gt 0 ]
