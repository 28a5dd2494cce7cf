#!/usr/bin/env bash
# Builds the library, its example, the archive site and their tests, then runs all tests under Mono
# and Xvfb (the site's tests serve it with src/DalreBex/serve.sh).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build example/Example.vbproj
dotnet build tests/Tests.vbproj
dotnet build tests/Web/WebTests.csproj
# The tests run on a virtual display with a window manager (openbox), which tells programs which
# window is active.
export MONO_IOMAP=all RUNNER="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
xvfb-run -a sh -c 'openbox >/dev/null 2>&1 & sleep 1; exec mono "$RUNNER" tests/bin/Debug/net48/Tests.dll tests/Web/bin/Debug/net48/WebTests.dll -noappdomain'
