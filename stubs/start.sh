#!/bin/bash
# Starts, once, what the project's code talks to on this machine: MariaDB from the build's own data
# folder (.build/mariadb) and the SQL Server stand-in (stubs/SqlServer) in front of it. A second run
# leaves what already runs alone.
set -e
ROOT=$(cd "$(dirname "$0")/.." && pwd)
DATA=$ROOT/.build/mariadb
OUT=$ROOT/.build/sqlserver
CONF=$ROOT/stubs/SqlServer/App.config
setting() { sed -n "s/.*key=\"$1\" value=\"\([^\"]*\)\".*/\1/p" "$CONF"; }
DBUSER=$(setting MariaDbUser); DBPASS=$(setting MariaDbPassword); DBPORT=$(setting MariaDbPort); TDSPORT=$(setting TcpPort)
SQL="mariadb --no-defaults --socket=$DATA/mariadb.sock -uroot"

# MariaDB
mkdir -p "$DATA"
cat > "$DATA/my.cnf" <<CNF
[mariadbd]
datadir=$DATA/data
socket=$DATA/mariadb.sock
pid-file=$DATA/mariadb.pid
log-error=$DATA/error.log
bind-address=127.0.0.1
port=$DBPORT
skip-name-resolve
lower_case_table_names=1
character-set-server=utf8mb4
collation-server=utf8mb4_general_ci
user=root
CNF
if [ ! -d "$DATA/data/mysql" ]; then
  mariadb-install-db --defaults-file="$DATA/my.cnf" --auth-root-authentication-method=socket >"$DATA/install.log" 2>&1
fi
if ! $SQL -e 'SELECT 1' >/dev/null 2>&1; then
  (setsid /usr/sbin/mariadbd --defaults-file="$DATA/my.cnf" </dev/null >/dev/null 2>&1 &)
  for i in $(seq 120); do $SQL -e 'SELECT 1' >/dev/null 2>&1 && break; sleep 0.5; done
  $SQL -e 'SELECT 1' >/dev/null || { tail -20 "$DATA/error.log"; exit 1; }
fi
$SQL -e "CREATE USER IF NOT EXISTS '$DBUSER'@'127.0.0.1' IDENTIFIED BY '$DBPASS';
  ALTER USER '$DBUSER'@'127.0.0.1' IDENTIFIED BY '$DBPASS';
  GRANT ALL PRIVILEGES ON *.* TO '$DBUSER'@'127.0.0.1' WITH GRANT OPTION;"

# Windows authentication (Integrated Security=True): a Kerberos realm of this machine's own, its KDC
# on 127.0.0.1 only, holding the stand-in's service principals (in its keytab) and a ticket for the
# running user. The test and start commands export KRB5_CONFIG and KRB5CCNAME for the client side.
KRB=$ROOT/.build/krb5 REALM=CAPANEGOCIO.LOCAL
export KRB5_CONFIG=$KRB/krb5.conf KRB5_KDC_PROFILE=$KRB/kdc.conf KRB5CCNAME=FILE:$KRB/ccache KRB5_KTNAME=FILE:$KRB/sqlserver.keytab
mkdir -p "$KRB"
cat > "$KRB/krb5.conf" <<CNF
[libdefaults]
    default_realm = $REALM
    dns_lookup_kdc = false
    dns_lookup_realm = false
    rdns = false
[realms]
    $REALM = {
        kdc = 127.0.0.1
    }
[domain_realm]
    localhost = $REALM
CNF
cat > "$KRB/kdc.conf" <<CNF
[kdcdefaults]
    kdc_listen = 127.0.0.1
    kdc_tcp_listen = 127.0.0.1
[realms]
    $REALM = {
        database_name = $KRB/principal
        key_stash_file = $KRB/stash
        acl_file = $KRB/kadm5.acl
    }
[logging]
    kdc = FILE:$KRB/kdc.log
CNF
if [ ! -f "$KRB/principal" ]; then
  kdb5_util create -s -r $REALM -P "$(head -c 24 /dev/urandom | base64)" >/dev/null
  for spn in MSSQLSvc/localhost:$TDSPORT MSSQLSvc/localhost MSSQLSvc/127.0.0.1:$TDSPORT; do
    kadmin.local -q "addprinc -randkey $spn" >/dev/null 2>&1
    kadmin.local -q "ktadd -k $KRB/sqlserver.keytab $spn" >/dev/null
  done
  head -c 24 /dev/urandom | base64 > "$KRB/user.pw"
  kadmin.local -q "addprinc -pw $(cat "$KRB/user.pw") $(id -un)" >/dev/null 2>&1
fi
pgrep -f "krb5kdc -P $KRB/kdc.pid" >/dev/null || krb5kdc -P "$KRB/kdc.pid"
klist -s 2>/dev/null || kinit "$(id -un)" <"$KRB/user.pw" >/dev/null

# The SQL Server stand-in
answers() { (exec 3<>"/dev/tcp/127.0.0.1/$TDSPORT") 2>/dev/null; }
if ! answers; then
  DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1 dotnet build "$ROOT/stubs/SqlServer/SqlServer.vbproj" -c Release -o "$OUT" -nologo -v q >"$ROOT/.build/sqlserver-build.log" 2>&1 \
    || { cat "$ROOT/.build/sqlserver-build.log"; exit 1; }
  nohup mono "$OUT/SqlServer.exe" </dev/null >>"$ROOT/.build/sqlserver.log" 2>&1 &
  echo $! >"$ROOT/.build/sqlserver.pid"
  for i in $(seq 60); do answers && break; sleep 0.5; done
  answers || { cat "$ROOT/.build/sqlserver.log"; exit 1; }
fi

# The zensatro web service stand-in
ZOUT=$ROOT/.build/zensatro
ZPORT=$(sed -n 's/.*key="Port" value="\([^"]*\)".*/\1/p' "$ROOT/stubs/zensatro/App.config")
zanswers() { (exec 3<>"/dev/tcp/127.0.0.1/$ZPORT") 2>/dev/null; }
if ! zanswers; then
  dotnet build "$ROOT/stubs/zensatro/Zensatro.vbproj" -c Release -o "$ZOUT" -nologo -v q >"$ROOT/.build/zensatro-build.log" 2>&1 \
    || { cat "$ROOT/.build/zensatro-build.log"; exit 1; }
  nohup mono "$ZOUT/Zensatro.exe" </dev/null >>"$ROOT/.build/zensatro.log" 2>&1 &
  echo $! >"$ROOT/.build/zensatro.pid"
  for i in $(seq 60); do zanswers && break; sleep 0.5; done
  zanswers || { cat "$ROOT/.build/zensatro.log"; exit 1; }
fi

# Cierre names the server SOFTWARE\SQLEXPRESS: that host is this machine.
grep -qiE '^[^#]*[[:space:]]SOFTWARE([[:space:]]|$)' /etc/hosts || echo '127.0.0.1 SOFTWARE' >>/etc/hosts
