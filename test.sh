#!/usr/bin/env bash
# Builds every part and runs all the tests under Mono, on a virtual display.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build PelnoLinSuite.slnx
xvfb-run -a mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  003_PelnoLin/tests/bin/Debug/net48/Interop.PelnoLin.Tests.dll \
  001_ChangePortfolio/tests/bin/Debug/net48/ChangePortfolio.Tests.dll \
  002_MessageProCrypto/tests/bin/Debug/net48/MessageProCrypto.Tests.dll \
  004_TestCOM/tests/bin/Debug/net48/TestCOM.Tests.dll -parallel none
