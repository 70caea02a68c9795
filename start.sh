#!/usr/bin/env bash
# Builds the program and starts it under Mono; arguments go to the program (e.g. /a <adaptation folder>).
# Without a display it runs under Xvfb, with openbox as window manager when that is installed.
set -e
cd "$(dirname "$0")"
dotnet build src/GaltaRioDIUserInterface.vbproj -nologo -v q -clp:ErrorsOnly
export MONO_IOMAP=all FONTCONFIG_FILE="$PWD/fonts.conf"
if [ -z "${DISPLAY:-}" ]; then
  exec xvfb-run -a -s "-screen 0 1280x1024x24" sh -c '(command -v openbox >/dev/null && openbox >/dev/null 2>&1 &); exec mono bin/DI_UserInterface.exe "$@"' sh "$@"
fi
exec mono bin/DI_UserInterface.exe "$@"
