#!/usr/bin/env bash
# Builds the stand-in native library, the library, the program, the example and the tests, and puts
# the stand-in beside each program. "./build.sh test" then runs the tests, under Xvfb where there is
# no display.
set -euo pipefail
cd "$(dirname "$0")"
gcc -shared -fPIC -O2 -Wall -fvisibility=hidden -o stubs/cm_nbmx100/libcm_nbmx100.so stubs/cm_nbmx100/cm_nbmx100.c
for proj in Midevik/src/Midevik.vbproj examples/ModelTour/ModelTour.vbproj tests/Midevik.Tests.vbproj; do
    dotnet build -nologo -v q "$proj"
    cp stubs/cm_nbmx100/libcm_nbmx100.so "$(dirname "$proj")/bin/Debug/net48/"
done
[ "${1:-}" = test ] || exit 0

# The runner goes beside the tests, so that the program's info folder stands beside the running
# program, as it does beside Midevik.exe.
console=$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/nunit.consolerunner" -name nunit3-console.exe | head -n 1)
cp -r "$(dirname "$console")"/. tests/bin/Debug/net48/
# The tests keep their settings in a home of their own, and the chip is the stand-in's default.
export HOME="$PWD/tests/bin/home" MONO_IOMAP=all BROWSER="$PWD/tests/browser.sh"
unset CM_NBMX100_CHIP
rm -rf "$HOME" && mkdir -p "$HOME"
runner=(mono tests/bin/Debug/net48/nunit3-console.exe tests/bin/Debug/net48/Midevik.Tests.dll --inprocess --noresult)
[ -n "${DISPLAY:-}" ] || runner=(xvfb-run -a -s "-screen 0 1280x1024x24" "${runner[@]}")
status=0
"${runner[@]}" | tee tests/bin/test.log || status=$?
# The summary again, as one plain line.
sed -n 's/.*Test Count: [0-9]*, Passed: \([0-9]*\), Failed: \([0-9]*\).*/\1 passed, \2 failed/p' tests/bin/test.log
exit $status
