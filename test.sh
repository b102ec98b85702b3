#!/bin/bash
# Builds the library, its stand-ins, the example and the tests, then runs the tests under Mono.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build tests/Tests.vbproj -nologo -v q -clp:ErrorsOnly
dotnet build example/Example.vbproj -nologo -v q -clp:ErrorsOnly
dotnet build src/CSharp/CSharp.csproj -nologo -v q -clp:ErrorsOnly
# The host these jobs were written for is a Chinese Windows: GBK is its default encoding, SimSun its font.
export MONO_IOMAP=all LC_ALL=zh_CN.GBK FONTCONFIG_FILE="$PWD/fonts.conf"
cd tests/bin/Debug/net48
xvfb-run -a mono xunit.console.exe CommonLib.Tests.dll -parallel none -noshadow "$@"
