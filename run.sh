#!/bin/bash
# Builds and starts the library's example under Mono (in a virtual display where none is set).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build example/Example.vbproj -nologo -v q -clp:ErrorsOnly
# The host these jobs were written for is a Chinese Windows: GBK is its default encoding, SimSun its font.
export MONO_IOMAP=all LC_ALL=zh_CN.GBK FONTCONFIG_FILE="$PWD/fonts.conf"
cd example/bin/Debug/net48
if [ -z "${DISPLAY:-}" ]; then exec xvfb-run -a mono CommonLibExample.exe "$@"; fi
exec mono CommonLibExample.exe "$@"
