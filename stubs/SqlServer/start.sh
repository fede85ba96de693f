#!/usr/bin/env bash
# Builds and starts the SQL Server stand-in in the background and prints its port.
# Usage: stubs/SqlServer/start.sh [port] [data folder] [logins file]
set -e
here=$(cd "$(dirname "$0")" && pwd)
port=${1:-14330}
data=${2:-$HOME/.sqlserver-standin}
mkdir -p "$data"
dotnet build "$here/SqlServer.csproj" -nologo -v q >/dev/null
nohup dotnet "$here/bin/Debug/SqlServer.dll" "$port" "$data" ${3:+"$3"} >"$data/server.log" 2>&1 &
echo $! >"$data/server.pid"
for i in $(seq 1 100); do
  (echo >"/dev/tcp/127.0.0.1/$port") 2>/dev/null && { echo "$port"; exit 0; }
  sleep 0.2
done
echo "the stand-in did not start; see $data/server.log" >&2
exit 1
