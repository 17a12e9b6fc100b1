#!/usr/bin/env bash
# Starts the SQL Server stand-in (source database Nguon with sample rows, destination Dich, in
# ./data), then the program under Mono, on Xvfb when there is no display.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build BaoCaoTaiChinh.sln -nologo -v q
exec 3< <(exec dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll --port 1433 --data data --user sa --password Sa_12345 \
  --load Nguon=src/Schema.sql --load Nguon=stubs/SqlServer/SampleData.sql --load Dich=src/Schema.sql)
server=$!
trap 'kill $server' EXIT
read -r -u 3 ready && echo "SQL Server stand-in: $ready"
export MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then mono src/bin/Debug/net48/BaoCaoTaiChinh.exe; else xvfb-run -a mono src/bin/Debug/net48/BaoCaoTaiChinh.exe; fi
