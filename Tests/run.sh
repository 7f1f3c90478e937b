#!/usr/bin/env bash
# Runs the tests under Mono in a virtual X display with a window manager and a tray, as the
# forms' minimise and tray icon need. Build first: dotnet build All.slnx -c Release
# The runner is copied beside the tests, so that the programs' StartupPath is this folder.
# Mono's NotifyIcon finalizer can throw at shutdown, once the X connection is closed, after the
# runner has written its results, so the outcome is read from the results file.
set -e
cd "$(dirname "$0")/bin/Release/net48"
cp "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/* .
rm -f results.xml
timeout 900 xvfb-run -a sh -c 'openbox >/dev/null 2>&1 & trayer >/dev/null 2>&1 & sleep 1; mono xunit.console.exe Tests.dll -noappdomain -xml results.xml' || true
strResult=$(grep -o '<assembly [^>]*' results.xml)
[[ $strResult == *' failed="0" '* && $strResult == *' errors="0"'* ]]
