#!/bin/bash
# The README's test command: starts MariaDB and the stand-ins, builds everything and runs the
# xunit tests under Mono, with a virtual display for the MsgBox calls some jobs end in.
set -e
ROOT=$(cd "$(dirname "$0")/.." && pwd)
bash "$ROOT/stubs/start.sh"
# The Kerberos realm stubs/start.sh keeps, for Integrated Security.
export KRB5_CONFIG=$ROOT/.build/krb5/krb5.conf KRB5CCNAME=FILE:$ROOT/.build/krb5/ccache
dotnet build "$ROOT/CapaNegocio.slnx" -nologo -v q -clp:ErrorsOnly
export MONO_IOMAP=all
# The runner goes beside the tests, with their config as its own, and runs them in its own
# application domain: Mono reads applicationSettings and system.web only from the program's config.
OUT=$ROOT/tests/bin/Debug/net48
cp "$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/"xunit.* "$OUT/"
cp "$OUT/CapaNegocio.Tests.dll.config" "$OUT/xunit.console.exe.config"
set -o pipefail
xvfb-run -a mono "$OUT/xunit.console.exe" "$OUT/CapaNegocio.Tests.dll" -appdomains denied "$@" | tee "$ROOT/.build/tests.log"
# The closing line in the plain form CI reads: N passed, N failed.
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$ROOT/.build/tests.log" |
  awk '{print "xunit: " $1-$2-$3-$4 " passed, " $2+$3 " failed, " $4 " skipped"}'
