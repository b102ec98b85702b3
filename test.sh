#!/bin/bash
# Builds the library, its stand-ins, the example and the tests, then runs the tests under Mono.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build tests/Tests.vbproj -nologo -v q -clp:ErrorsOnly
dotnet build example/Example.vbproj -nologo -v q -clp:ErrorsOnly
export MONO_IOMAP=all
cd tests/bin/Debug/net48
xvfb-run -a mono xunit.console.exe CommonLib.Tests.dll -parallel none "$@"
