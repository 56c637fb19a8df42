#!/usr/bin/env bash
# Builds every part and runs all the tests under Mono, on a virtual display.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build PelnoLinSuite.slnx
# A fresh home keeps a file-dialog folder that Mono saved in an earlier run out of the tests.
HOME="$(mktemp -d)" xvfb-run -a mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  PelnoLin/tests/bin/Debug/net48/Interop.PelnoLin.Tests.dll \
  ChangePortfolio/tests/bin/Debug/net48/ChangePortfolio.Tests.dll \
  MessageProCrypto/tests/bin/Debug/net48/MessageProCrypto.Tests.dll \
  TestCOM/tests/bin/Debug/net48/TestCOM.Tests.dll -parallel none
