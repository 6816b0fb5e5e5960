#!/bin/bash
# Builds the whole solution and runs all tests under Mono (on a hidden X display where there is none).
set -e
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build Umgebungslaerm.sln -c Release -nologo -v quiet
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
# The tests start from empty user settings and application data, as a first start of the program does.
export XDG_CONFIG_HOME=$(mktemp -d) XDG_DATA_HOME=$(mktemp -d)
if [ -z "$DISPLAY" ]; then
  timeout 1800 xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" tests/bin/Release/Tests.dll -noshadow "$@"
else
  timeout 1800 mono "$runner" tests/bin/Release/Tests.dll -noshadow "$@"
fi
