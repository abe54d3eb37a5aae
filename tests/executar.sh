#!/usr/bin/env bash
# Compila e roda os testes sob o Mono, numa tela virtual (Xvfb).
set -e
cd "$(dirname "$0")"
dotnet build PAFNFce.Tests.vbproj -nologo -v q
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
xvfb-run -a mono "$runner" bin/Debug/net48/PAFNFce.Tests.dll -parallel none -noshadow "$@"
