#!/bin/bash
# The README's start command: starts MariaDB and the stand-ins, creates the example's databases
# when they are missing, builds and runs the example.
set -e
ROOT=$(cd "$(dirname "$0")/.." && pwd)
bash "$ROOT/stubs/start.sh"
# The Kerberos realm stubs/start.sh keeps, for Integrated Security.
export KRB5_CONFIG=$ROOT/.build/krb5/krb5.conf KRB5CCNAME=FILE:$ROOT/.build/krb5/ccache
dotnet build "$ROOT/examples/Ejemplo.vbproj" -nologo -v q -clp:ErrorsOnly
MONO_IOMAP=all mono "$ROOT/examples/bin/Debug/net48/Ejemplo.exe"
