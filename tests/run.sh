#!/usr/bin/env bash
# Builds the program and its tests, then runs the tests under Mono and Xvfb. Each test class
# (tests/MELTADOR.Tests/<Class>.vb) runs in a process of its own: a fresh start of the program,
# since a session, once online or offline, stays so until the program ends.
set -eu
cd "$(dirname "$0")/.."
dotnet build tests/MELTADOR.Tests -nologo -v q
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
export MONO_IOMAP=all
rm -rf tests/results; mkdir -p tests/results
# -noreset: the X server stays up between a process's connections (one that resets when a
# connection closes now and then refuses the next).
for file in tests/MELTADOR.Tests/*Tests.vb; do
  class=$(basename "$file" .vb)
  timeout 300 xvfb-run -a -s "-screen 0 640x480x8 -noreset" mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    tests/MELTADOR.Tests/bin/Debug/net48/MELTADOR.Tests.dll -noshadow -parallel none \
    -class "MELTADOR.Tests.$class" -xml "tests/results/$class.xml" "$@" 2>&1 |
    grep -v -e '^  at ' -e 'ThreadAbortException' -e 'Finalization of domain' -e 'NullReferenceException: Object reference not set to an instance of an object$' || true
done
count() { cat tests/results/*.xml 2>/dev/null | grep -o "<assembly [^>]* $1=\"[0-9]*\"" | sed 's/.*="\([0-9]*\)"/\1/' | awk '{s+=$1} END {print s+0}'; }
passed=$(count passed); failed=$(count failed); errors=$(count errors)
ran=$(ls tests/results | wc -l); classes=$(ls tests/MELTADOR.Tests/*Tests.vb | wc -l)
echo "$passed passed, $failed failed"
[ "$ran" = "$classes" ] && [ "$failed" = 0 ] && [ "$errors" = 0 ] && [ "$passed" -gt 0 ]
