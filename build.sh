#!/bin/bash
# Builds every part that is in the build, then runs all tests under Mono and Xvfb.
# Usage: ./build.sh          build and test
#        ./build.sh build    build only
set -e
cd "$(dirname "$0")"
dotnet build All.slnx -nologo -v:q -clp:ErrorsOnly
[ "$1" = "build" ] && exit 0
export MONO_IOMAP=all LANG=C.UTF-8
cd tests/bin/Debug/net48
# The runner is copied beside the tests, so that Application.StartupPath is the program folder.
cp ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/* .
OUT=$(mktemp)
# The tests run with a home and a temp folder of their own: the logs, the file dialog's last folder and
# the copies the tests make start empty and are removed afterwards.
RUNDIR=$(mktemp -d)
mkdir -p $RUNDIR/home $RUNDIR/tmp
# A modal message box would wait for ever under Xvfb: the run is bounded.
HOME=$RUNDIR/home TMPDIR=$RUNDIR/tmp timeout 1800 xvfb-run -a -s "-screen 0 1280x1024x24" mono xunit.console.exe Tests.dll -noshadow -parallel none -noappdomain 2>&1 | tee $OUT
rc=${PIPESTATUS[0]}
rm -rf $RUNDIR
tot=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' $OUT | tail -1)
t=$(echo "$tot" | sed 's/Total: \([0-9]*\).*/\1/'); f=$(echo "$tot" | sed 's/.*Failed: \([0-9]*\).*/\1/'); s=$(echo "$tot" | sed 's/.*Skipped: \([0-9]*\)/\1/')
e=$(echo "$tot" | sed 's/.*Errors: \([0-9]*\).*/\1/')
[ -n "$t" ] && echo "$((t-f-s)) passed, $f failed, $s skipped"
# Mono's finalizer may still fail while the process ends, after the summary: the summary decides.
[ -n "$t" ] && [ "$t" -gt 0 ] && [ "$f" = 0 ] && [ "$e" = 0 ] && rc=0
exit $rc
