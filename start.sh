#!/usr/bin/env bash
# Starts JalnoLor under Mono on this machine: the SQL Server stand-in with the program's databases
# on 127.0.0.1, and what an installation leaves on disk (Program Files with the maker's utilities,
# the SierraDocs and NortevaDocs folders). No ss.dat and no licence are installed, so the program
# stops at its licence check. MODO=1 starts it unattended (NortevaDocs\mMet.txt).
set -euo pipefail
top=$(cd "$(dirname "$0")" && pwd)
export MONO_IOMAP=all
dotnet build "$top/JalnoLor.slnx" -c Release -v q -nologo

port=${PUERTO:-14330}
data=$(mktemp -d /tmp/jalnolor-sql.XXXX)
bd=$top/002_JalnoLor/src/BD
mono "$top/stubs/SqlServer/bin/Release/net48/SqlServer.exe" "$port" "$data" BDSeg="$bd/BDSeg.sql" \
  BDCnt_000001_2026="$bd/BDCnt.sql" BDOpe_000001_2026="$bd/BDOpe.sql" BDPdv="$bd/BDPdv.sql" > "$data/server.log" 2>&1 &
svr=$!
trap 'kill $svr 2>/dev/null || true; rm -rf "$data"' EXIT
for i in $(seq 1 150); do (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.2; done

# The program's "drive" is the first two characters of its working folder: /tmp/jalnolor gives /t.
mkdir -p /tmp/jalnolor /t/SierraDocs/Imag /t/SierraDocs/Pdv /t/NortevaDocs
# norteva.txt is the program's own switch for running beside other mono processes (the stand-in).
touch /t/NortevaDocs/norteva.txt
echo "${MODO:-0}" > /t/NortevaDocs/mMet.txt
export programfiles=/tmp/jalnolor/ProgramFiles
for f in "Utilerias Sierra/Utilerias de Base de Datos SQL/SieIbd.exe" "Utilerias SIERRA/Autorizar Licencia/SieKey.exe"; do
  mkdir -p "$programfiles/$(dirname "$f")" && touch "$programfiles/$f"
done
cd /tmp/jalnolor
mono "$top/002_JalnoLor/src/bin/Release/net48/JalnoLor.exe"
