#!/usr/bin/env bash
# Builds the program and its tests, then runs the tests under Mono in a virtual X display.
# Needs the database (stubs/db/start.sh) and the PDF printer (see README.md) running.
set -uo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/BK0713F.Tests.vbproj -v q -nologo || exit 1
cd tests/bin/Debug/net48
MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24" \
  mono xunit.console.exe BK0713F.Tests.dll -noappdomain -noshadow -parallel none "$@" | tee /tmp/bk0713f-tests.log
rc=${PIPESTATUS[0]}
sum=$(grep -oE "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+" /tmp/bk0713f-tests.log | tail -n 1)
read -r total errors failed skipped <<<"$(echo "$sum" | grep -oE "[0-9]+" | tr '\n' ' ')"
echo "tests: $((total - errors - failed - skipped)) passed, $((errors + failed)) failed, ${skipped:-0} skipped"
exit $rc
