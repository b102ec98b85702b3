#!/bin/bash
# Builds and starts the library's example under Mono (in a virtual display where none is set).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build example/Example.vbproj -nologo -v q -clp:ErrorsOnly
export MONO_IOMAP=all
cd example/bin/Debug/net48
if [ -z "${DISPLAY:-}" ]; then exec xvfb-run -a mono CommonLibExample.exe "$@"; fi
exec mono CommonLibExample.exe "$@"
