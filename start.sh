#!/bin/bash
# Builds the program and starts it under Mono, on $DISPLAY or under xvfb-run when there is none.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build src/TorrelioQuestTool.vbproj -c Release -nologo
export MONO_IOMAP=all
# The desktop programs that the program starts by name (explorer.exe, WINWORD.EXE, POWERPNT.EXE).
export PATH="$PWD/stubs/desktop:$PATH"
# A desktop has a locale; without one Mono gives the invariant culture, which the program cannot use.
case "${LANG:-C}" in C|C.*|POSIX) export LANG=en_GB.UTF-8 ;; esac
cd src/bin/Release/net48
if [ -n "${DISPLAY:-}" ]; then
  exec mono TorrelioQuestTool.exe "$@"
else
  exec xvfb-run -a -s "-screen 0 1600x1000x24" mono TorrelioQuestTool.exe "$@"
fi
