#!/bin/sh
# Builds the program and its tests, then runs the tests under Mono (needs a display: xvfb-run).
set -e
cd "$(dirname "$0")"
dotnet build CalbeTo.Tests.vbproj -nologo -v q
cd bin/Debug/net48
rm -f ./*.xml
MONO_IOMAP=all mono xunit.console.exe CalbeTo.Tests.dll -parallel none -noshadow -xml results.xml "$@" | tee run.log
# The closing line in the plain form: N passed, N failed
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' run.log |
  awk '{ printf "%d passed, %d failed, %d skipped\n", $1 - $2 - $3 - $4, $2 + $3, $4; bad = ($2 + $3 > 0); seen = 1 }
       END { exit (bad || !seen) }'
