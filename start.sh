#!/usr/bin/env bash
# Starts one of the programs on this machine:
#   ./start.sh pdv      the point-of-sale program (prjPDV), with PostgreSQL (db/setup.sh)
#   ./start.sh config   the fiscal-printer set-up program (nConfigECFPDV)
#   ./start.sh modulos TAG   jalneMex's screen TAG, opened by the host's stand-in (examples/jalneMexHost)
# Each gets the stand-in fiscal printer (stubs/ecf-printer) and a display (Xvfb :99 where DISPLAY is unset).
set -euo pipefail
cd "$(dirname "$0")"
case "${1:-}" in
  pdv)    proj=prjPDV/src/prjPDV.vbproj; exe=prjPDV.exe ;;
  config) proj=nConfigECFPDV/src/nConfigECFPDV.vbproj; exe=nConfigECFPDV.exe ;;
  modulos) proj=examples/jalneMexHost/jalneMexHost.vbproj; exe=jalneMexHost.exe ;;
  *) echo "usage: $0 pdv|config|modulos TAG" >&2; exit 2 ;;
esac
export MONO_IOMAP=all
dotnet build "$proj" -nologo -v q -clp:ErrorsOnly
out=$(dirname "$proj")/bin/Debug/net48
db/setup.sh
# Windows keeps the user's proxy choice under Internet Settings, which Procedures.Get_Proxy reads
# before the NFS-e, boleto and GNRE services; Mono's registry starts without it: no proxy.
reg="$HOME/.mono/registry/CurrentUser/software/microsoft/windows/currentversion/internet settings"
[ -f "$reg/values.xml" ] || { mkdir -p "$reg"; echo '<values><value name="ProxyEnable" type="int">0</value></values>' > "$reg/values.xml"; }
cp db/conexao.xml db/configuracao_inicial.xml db/config_pdv.xml db/ConfigECF.txt "$out/"
# nConfigECFPDV sets up and tests the fiscal printer (ECF): there config_pdv.xml names model 1, the PririroFiscal printer.
if [ "$1" = config ]; then sed -i 's|<modelo>[0-9]*</modelo>|<modelo>1</modelo>|' "$out/config_pdv.xml"; fi
port=$(stubs/ecf-printer/start.sh /tmp/ecf-printer)
echo "<PririroFiscal><Configuracao><Porta>$port</Porta></Configuracao></PririroFiscal>" > "$out/PririroFiscal.xml"
# jalneMex's agrochemical screens send to the CIDASC/SIGA servers: their stand-in, at app.config's UrlApiCidasc/UrlApiSiga.
if [ "$1" = modulos ]; then stubs/cidasc/start.sh /tmp/cidasc >/dev/null; fi
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  export DISPLAY=:99
  sleep 1
fi
cd "$out"
# The programs read and write dates and numbers as a Brazilian machine does (dd/MM/yyyy).
export LANG=pt_BR.UTF-8
exec mono "$exe" "${@:2}"
