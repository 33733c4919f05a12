#!/usr/bin/env bash
# Builds all the parts and runs every test with xunit's console runner under Mono.
# Windows Forms needs a display: run it as `xvfb-run -a ./test.sh`. A run that hangs fails after
# 15 minutes.
set -e
cd "$(dirname "$0")"
dotnet build TZWebBrowserCtrl.slnx -c Release
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
timeout 900 mono "$runner" \
  003_TZWebBrowserCtrl/test/bin/Release/net48/TZWebBrowserCtrl.Tests.dll \
  002_HTMLButtonVB/test/bin/Release/net48/HTMLButtonVB.Tests.dll \
  001_BrowserVB/test/bin/Release/net48/BrowserVB.Tests.dll \
  -parallel none
