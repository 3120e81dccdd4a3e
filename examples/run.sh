#!/bin/bash
# The README's start command: starts MariaDB and the stand-ins, creates the example's databases
# when they are missing, builds and runs the example.
set -e
ROOT=$(cd "$(dirname "$0")/.." && pwd)
bash "$ROOT/stubs/start.sh"
dotnet build "$ROOT/examples/Ejemplo.vbproj" -nologo -v q -clp:ErrorsOnly
MONO_IOMAP=all mono "$ROOT/examples/bin/Debug/net48/Ejemplo.exe"
