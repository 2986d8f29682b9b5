#!/usr/bin/env bash
# Starts the CIDASC/SIGA servers' stand-in (cidasc_server.py, an outside server's stand-in) in the background.
# usage: start.sh [DIR] [PORT]   -- DIR (default /tmp/cidasc), PORT (default 8931, the port of the
# UrlApiCidasc and UrlApiSiga settings) receive:
#   registros.json   the records it took, by protocol
#   requisicoes.log  one line per request received
#   server.pid       the stand-in's process id (stop it with: kill $(cat DIR/server.pid))
# Prints its address once it answers.
set -euo pipefail
dir="${1:-/tmp/cidasc}"
port="${2:-8931}"
mkdir -p "$dir"
python3 "$(dirname "$0")/cidasc_server.py" "$port" "$dir" >/dev/null 2>&1 &
echo $! > "$dir/server.pid"
for _ in $(seq 50); do
  (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && { echo "http://localhost:$port"; exit 0; }
  sleep 0.1
done
echo "cidasc stand-in did not start" >&2
exit 1
