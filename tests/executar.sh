#!/usr/bin/env bash
# Compila e roda os testes sob o Mono, numa tela virtual (Xvfb). O xunit roda na pasta do
# binário dos testes, onde o módulo grava as pastas C:\..., o log e o PDF.
set -e
aqui=$(cd "$(dirname "$0")" && pwd)
dotnet build "$aqui/PAFNFce.Tests.vbproj" -nologo -v q
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
xvfb-run -a mono "$runner" "$aqui/bin/Debug/net48/PAFNFce.Tests.dll" -parallel none -noshadow "$@"
