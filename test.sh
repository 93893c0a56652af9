#!/usr/bin/env bash
# Builds every part (TheImageCollector.sln) and runs the xunit tests under Mono.
# Uses the DISPLAY it is given, or starts an Xvfb of its own through xvfb-run.
set -uo pipefail
cd "$(dirname "$0")"
dotnet build TheImageCollector.sln -v q -nologo || exit 1
RUNNER="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
export MONO_IOMAP=all PATH="$PWD/stubs/XdgOpen/bin/Debug/net48:$PATH" no_proxy=127.0.0.1,localhost
if [ -n "${DISPLAY:-}" ]; then
  timeout 1200 mono "$RUNNER" tests/bin/Debug/net48/TIC.Tests.dll -noshadow
else
  timeout 1200 xvfb-run -a -s "-screen 0 1600x1000x24" mono "$RUNNER" tests/bin/Debug/net48/TIC.Tests.dll -noshadow
fi
