#!/usr/bin/env bash
# Builds the program and starts it under Mono; arguments go to the program (e.g. /a <adaptation folder>).
set -e
cd "$(dirname "$0")"
dotnet build src/GaltaRioDIUserInterface.vbproj -nologo -v q -clp:ErrorsOnly
export MONO_IOMAP=all
if [ -z "${DISPLAY:-}" ]; then exec xvfb-run -a -s "-screen 0 1280x1024x24" mono bin/DI_UserInterface.exe "$@"; fi
exec mono bin/DI_UserInterface.exe "$@"
