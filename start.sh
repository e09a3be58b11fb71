#!/usr/bin/env bash
# Builds the program and starts it from the folder that holds data/.
set -euo pipefail
cd "$(dirname "$0")"
. ./deps.sh
dotnet build src -c Release -nologo -v q -clp:ErrorsOnly
cd src/bin/Release/net48
MONO_IOMAP=all exec mono UnicodeGaiji2MJCharacter100.exe
