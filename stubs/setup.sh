#!/usr/bin/env bash
# Setup for runs and tests on this machine: starts the SQL Server stand-in (stubs/SqlServer) on a
# fresh database made from db/schema.sql and db/data.sql, the SMTP stand-in (stubs/Smtp, on
# port 25, keeping mail in <data>/MAIL) and the directory stand-in (stubs/Ldap, on port 3890, with
# the account ESCRITORIO\ana / Segredo1), the e-invoicing API stand-in (stubs/Saphety, on port 8089,
# user suporte@escritorio.example / Segredo1), and writes the settings the programs
# read to reach it: the Mono registry values under HKLM\SOFTWARE\SELNEFEN\MILEVEX (and the
# Wow6432Node twin) and the JCP.JCF / JGP.JCF property files, with a data folder for the paths.
#   bash stubs/setup.sh            (data folder: ./data, port 14330)
#   bash stubs/setup.sh example    (the same, with the example rows of db/example.sql)
#   bash stubs/setup.sh stop       (stops the stand-ins)
set -euo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
data=${MILEVEX_DATA:-$root/data}
port=${MILEVEX_SQL_PORT:-14330}
pidfile="$data/sqlserver.pid"

for f in "$pidfile" "$data/smtp.pid" "$data/ldap.pid" "$data/saphety.pid"; do
  if [ -f "$f" ]; then kill "$(cat "$f")" 2>/dev/null || true; rm -f "$f"; fi
done
[ "${1:-}" = stop ] && exit 0

dotnet build "$root/stubs/SqlServer/SqlServer.vbproj" -nologo -v q >/dev/null
dotnet build "$root/stubs/Smtp/Smtp.vbproj" -nologo -v q >/dev/null
dotnet build "$root/stubs/Ldap/Ldap.vbproj" -nologo -v q >/dev/null
dotnet build "$root/stubs/Saphety/Saphety.vbproj" -nologo -v q >/dev/null
rm -rf "${data:?}"/*
mkdir -p "$data/LOG" "$data/DOC/PENDENTES" "$data/DOC/PRECLASSIFICADOS" "$data/MAIL" "$data/TMPWORDTAGSEXPORTED"
cp -r "$root/db/RemotePath/." "$data/"
nohup dotnet "$root/stubs/Smtp/bin/Debug/Smtp.dll" --port 25 --dir "$data/MAIL" > "$data/smtp.log" 2>&1 &
echo $! > "$data/smtp.pid"
nohup dotnet "$root/stubs/Ldap/bin/Debug/Ldap.dll" --port 3890 --domain ESCRITORIO --user ana --password Segredo1 > "$data/ldap.log" 2>&1 &
echo $! > "$data/ldap.pid"
nohup dotnet "$root/stubs/Saphety/bin/Debug/Saphety.dll" --port 8089 --user suporte@escritorio.example --password Segredo1 > "$data/saphety.log" 2>&1 &
echo $! > "$data/saphety.pid"
nohup dotnet "$root/stubs/SqlServer/bin/Debug/SqlServer.dll" --port "$port" --db "$data/milevex.db" \
  --user milevex --password milevex --winuser 'ESCRITORIO\ana' --winpassword Segredo1 --schema "$root/db/schema.sql" --data "$root/db/data.sql$([ "${1:-}" = example ] && echo ",$root/db/example.sql")" --reset \
  > "$data/sqlserver.log" 2>&1 &
echo $! > "$pidfile"
for _ in $(seq 1 100); do
  grep -q listening "$data/sqlserver.log" 2>/dev/null && grep -q listening "$data/smtp.log" 2>/dev/null && grep -q listening "$data/ldap.log" 2>/dev/null && grep -q listening "$data/saphety.log" 2>/dev/null && break
  kill -0 "$(cat "$pidfile")" 2>/dev/null || { cat "$data/sqlserver.log"; exit 1; }
  sleep 0.2
done

# Mono's csharp now and then dies at exit in its timer thread, after its work is done: try again.
csharp() { for _ in 1 2 3; do command csharp "$@" && return 0; done; return 1; }

cnn="Data Source=127.0.0.1,$port;Initial Catalog=MILEVEX;User ID=milevex;Password=milevex;"
for key in 'SOFTWARE\SELNEFEN\MILEVEX' 'SOFTWARE\Wow6432Node\SELNEFEN\MILEVEX'; do
  csharp -e "var k = @\"HKEY_LOCAL_MACHINE\\$key\";
    Microsoft.Win32.Registry.SetValue(k, \"ConnectionString\", \"$cnn\");
    Microsoft.Win32.Registry.SetValue(k, \"RemotePath\", \"$data/\");
    Microsoft.Win32.Registry.SetValue(k, \"RemoteServerName\", \"127.0.0.1,$port\");
    Microsoft.Win32.Registry.SetValue(k, \"SQLLoginEnabled\", \"1\");
    Microsoft.Win32.Registry.SetValue(k, \"PAIS\", \"PORTUGAL\");
    Microsoft.Win32.Registry.SetValue(k, \"ADServer\", \"127.0.0.1:3890\");
    Microsoft.Win32.Registry.SetValue(k, \"SaphetyServer\", \"http://127.0.0.1:8089/Dcn.Business.WebApi\");"
done
# 026's service: MileVex's install folder (Uninstall entry), .NET's InstallRoot (the regasm
# stand-ins of stubs/Windows) and the RemotePath it logs.
mkdir -p "$data/INSTALL"
csharp -e "Microsoft.Win32.Registry.SetValue(@\"HKEY_LOCAL_MACHINE\\SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\Uninstall\\MileVex\", \"DisplayName\", \"Selnefen MileVex\");
  Microsoft.Win32.Registry.SetValue(@\"HKEY_LOCAL_MACHINE\\SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\Uninstall\\MileVex\", \"InstallLocation\", \"$data/INSTALL/\");
  Microsoft.Win32.Registry.SetValue(@\"HKEY_LOCAL_MACHINE\\SOFTWARE\\Microsoft\\.NETFramework\", \"InstallRoot\", \"$root/stubs/Windows/Framework/\");"
printf 'ConnectionString=%s\nRemotePath=%s/\nRemoteServerName=127.0.0.1,%s\nSQLLoginEnabled=1\n' "$cnn" "$data" "$port" > "$data/JCP.JCF"
printf 'LogPath=%s/LOG/\n' "$data" > "$data/JGP.JCF"
# The Windows account of integrated-security logins, for GSSAPI's NTLM mechanism (gss-ntlmssp):
# programs run with NTLM_USER_FILE=data/ntlm_user log in to the stand-in as ESCRITORIO\ana.
printf 'ESCRITORIO:ana:Segredo1\n' > "$data/ntlm_user"
echo "SQL Server stand-in on 127.0.0.1:$port, data folder $data"
