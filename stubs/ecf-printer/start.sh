#!/usr/bin/env bash
# Starts the fiscal-printer stand-in (ecf_printer.py, a device stand-in) in the background.
# usage: start.sh [DIR]   -- DIR (default /tmp/ecf-printer) receives:
#   ttyECF      the serial port to give the library (PririroFiscal.xml, Configuracao/Porta)
#   comandos.log one line per command received
#   printer.pid  the stand-in's process id (stop it with: kill $(cat DIR/printer.pid))
# Prints the port path once it is ready.
set -euo pipefail
dir="${1:-/tmp/ecf-printer}"
mkdir -p "$dir"
rm -f "$dir/ttyECF"
python3 "$(dirname "$0")/ecf_printer.py" "$dir/ttyECF" "$dir/comandos.log" >/dev/null 2>&1 &
echo $! > "$dir/printer.pid"
for _ in $(seq 50); do
  [ -e "$dir/ttyECF" ] && { echo "$dir/ttyECF"; exit 0; }
  sleep 0.1
done
echo "ecf-printer stand-in did not start" >&2
exit 1
