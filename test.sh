#!/bin/bash
# Builds the program, the stand-ins and the tests, then runs the tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build tests/TorrelioQuestTool.Tests/TorrelioQuestTool.Tests.vbproj -c Release -nologo
runner=$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
export MONO_IOMAP=all
# The runner unloads the tests' domain at the end; Mono then finalizes the program's live controls,
# and its WinForms fails on that after every test has run. Nothing needs the unload.
export MONO_NO_UNLOAD=1
# A desktop has a locale; without one Mono gives the invariant culture, which the program cannot use.
case "${LANG:-C}" in C|C.*|POSIX) export LANG=en_GB.UTF-8 ;; esac
cd tests/TorrelioQuestTool.Tests/bin/Release/net48
# The runner sits beside the program's files, so the program finds its data at its start path.
cp "$(dirname "$runner")"/* .
tests=(timeout -k 30 900 mono xunit.console.exe TorrelioQuestTool.Tests.dll -parallel none -noshadow)
[ -n "${DISPLAY:-}" ] || tests=(xvfb-run -a -s "-screen 0 1600x1000x24" "${tests[@]}")
# Mono's drawing library (libgdiplus with fontconfig) is not safe when one thread frees fonts while
# another draws; now and then the runner dies of it natively, or hangs in Mono's crash reporter.
# A run that ends by a signal or the time limit, not by a failed test, is run once more.
status=0
"${tests[@]}" || status=$?
if [ "$status" -ge 124 ]; then
  echo "The test runner ended with status $status, not by a failed test; running the tests once more."
  status=0
  "${tests[@]}" || status=$?
fi
exit "$status"
