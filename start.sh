#!/usr/bin/env bash
# Starts JalnoLor under Mono on this machine: the SQL Server stand-in with the program's databases
# on 127.0.0.1, and what an installation leaves on disk (Program Files with the maker's utilities,
# the SierraDocs and NortevaDocs folders). No ss.dat and no licence are installed, so the program
# stops at its licence check. MODO=1 starts it unattended (NortevaDocs\mMet.txt).
# `start.sh layout <working folder> <SQL Server>` only lays out that installation (the tests use it).
set -euo pipefail
top=$(cd "$(dirname "$0")" && pwd)
export MONO_IOMAP=all
export programfiles=${programfiles:-/tmp/jalnolor/ProgramFiles}

# What an installation leaves on disk and the program reads, under the names the code spells: in
# Program Files the maker's utilities (as empty files), the SAT catalog and JalnoLor.Exe, whose
# version Load shows; on the "drive" (the first two characters of the working folder: /tmp/jalnolor
# gives /t) SierraDocs and NortevaDocs, whose InstLoc.txt names the SQL Server.
layout() {
  local drv=${1:0:2} pf=$programfiles
  mkdir -p "$drv/SierraDocs/Imag" "$drv/SierraDocs/Pdv" "$drv/SierraDocs/Pdf" "$drv/NortevaDocs" \
    "$pf/Utilerias Sierra/Utilerias de Base de Datos SQL" "$pf/Utilerias SIERRA/Utilerias de Base de Datos SQL" \
    "$pf/Utilerias SIERRA/Autorizar Licencia" "$pf/SoftEjemplo/Facturación/TxtSat" "$pf/Norteva/interfase Argus"
  # norteva.txt is the program's own switch for running beside other mono processes (the stand-in).
  touch "$drv/NortevaDocs/norteva.txt" "$pf/Utilerias Sierra/Utilerias de Base de Datos SQL/SieIbd.exe" \
    "$pf/Utilerias SIERRA/Autorizar Licencia/SieKey.exe"
  echo "$2" > "$drv/NortevaDocs/InstLoc.txt"
  cp "$top/dllActualizaBDOpe/src/TxtSat/c_ClaveProdServ.csv" "$pf/SoftEjemplo/Facturación/TxtSat/"
  ln -sf "$top/JalnoLor/src/bin/Release/net48/JalnoLor.exe" "$pf/Norteva/interfase Argus/JalnoLor.Exe"
}
if [ "${1:-}" = layout ]; then layout "$2" "$3"; exit; fi

dotnet build "$top/JalnoLor.slnx" -c Release -v q -nologo

port=${PUERTO:-14330}
data=$(mktemp -d /tmp/jalnolor-sql.XXXX)
bd=$top/JalnoLor/src/BD
mono "$top/stubs/SqlServer/bin/Release/net48/SqlServer.exe" "$port" "$data" BDSeg="$bd/BDSeg.sql" \
  BDCnt_000001_2026="$bd/BDCnt.sql" BDOpe_000001_2026="$bd/BDOpe.sql" BDPdv="$bd/BDPdv.sql" > "$data/server.log" 2>&1 &
svr=$!
trap 'kill $svr 2>/dev/null || true; rm -rf "$data"' EXIT
for i in $(seq 1 150); do (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.2; done

mkdir -p /tmp/jalnolor
layout /tmp/jalnolor "127.0.0.1,$port"
echo "${MODO:-0}" > /t/NortevaDocs/mMet.txt
cd /tmp/jalnolor
mono "$top/JalnoLor/src/bin/Release/net48/JalnoLor.exe"
