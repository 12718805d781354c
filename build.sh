#!/bin/bash
# Builds every part that compiles (All.sln) and runs all tests under Mono in a virtual screen.
set -e
cd "$(dirname "$0")"
# The modem-line library that lets Mono's SerialPort open the stand-in devices' pseudo-terminals.
mkdir -p stubs/ptyfix/bin && cc -shared -fPIC -O2 -o stubs/ptyfix/bin/libptyfix.so stubs/ptyfix/ptyfix.c -ldl
# The tests start from what the build puts in their folders, as in a clean checkout: a run leaves its
# data there (the stand-in devices' stored methods, settings, logs, exports), which the build keeps.
rm -rf */tests/*/bin/Release/net48
dotnet build All.sln -c Release -nologo -v q
RUNNER=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48
PTYFIX=$PWD/stubs/ptyfix/bin/libptyfix.so
# Mono's machine registry, whose uninstall entry announces the LibreOffice stand-in (stubs/Office).
REGISTRY=$PWD/stubs/Office/registry
status=0
for t in */tests/*/bin/Release/net48/*.Tests.dll; do
  d=$(dirname "$t")
  # The runner is started from the test's folder, so that Application.StartupPath (the programs'
  # data folder) is that folder.
  cp -n "$RUNNER"/xunit.console.exe "$RUNNER"/xunit.console.exe.config "$RUNNER"/*.dll "$d"/
  (cd "$d" && LD_PRELOAD="$PTYFIX" MONO_IOMAP=all MONO_REGISTRY_PATH="$REGISTRY" \
    xvfb-run -a mono xunit.console.exe "$(basename "$t")" -noshadow) || status=1
done
exit $status
