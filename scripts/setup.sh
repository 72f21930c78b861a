#!/usr/bin/env bash
# Shared by test.sh and start.sh: installs what is missing (Debian's mono-complete, xvfb and the
# packages named as arguments), points the program's two hosts and this machine's own name at
# 127.0.0.1 when they don't resolve, builds the stand-ins and the program, and defines
# start_stubs. Sourced, not run.
set -euo pipefail
root=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)
sudo=""
[ "$(id -u)" = 0 ] || sudo=sudo

need=()
command -v mono >/dev/null || need+=(mono-complete)
command -v xvfb-run >/dev/null || need+=(xvfb xauth)
for package in "$@"; do dpkg -s "$package" >/dev/null 2>&1 || need+=("$package"); done
if [ ${#need[@]} -gt 0 ]; then
  $sudo apt-get update -qq
  DEBIAN_FRONTEND=noninteractive $sudo apt-get install -y -qq "${need[@]}"
fi

for name in db-server.example alert-gateway.example "$(hostname)"; do
  getent hosts "$name" >/dev/null || echo "127.0.0.1 $name" | $sudo tee -a /etc/hosts >/dev/null
done

dotnet build "$root/stubs" -nologo -v q
dotnet build "$root/src" -nologo -v q

# start_stubs DATABASE ALERT_LOG: starts both stand-ins, stopped when the calling script ends.
start_stubs() {
  dotnet "$root/stubs/bin/Debug/net10.0/LorviZa.Stubs.dll" "$root/src/DB_SEQ.sql" "$1" "$2" &
  stubs_pid=$!
  trap 'kill $stubs_pid 2>/dev/null || true' EXIT
  for _ in $(seq 1 150); do
    if (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null && (exec 3<>/dev/tcp/127.0.0.1/5000) 2>/dev/null; then
      return 0
    fi
    kill -0 "$stubs_pid" 2>/dev/null || { echo "the stand-ins did not start" >&2; return 1; }
    sleep 0.2
  done
  echo "the stand-ins did not answer" >&2
  return 1
}
