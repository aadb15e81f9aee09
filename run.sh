#!/usr/bin/env bash
# ./run.sh: compila y arranca el sitio en http://127.0.0.1:8088/ con el sustituto de SQL Server.
# ./run.sh test: además corre las pruebas de tests/ y detiene todo lo que arrancó.
set -e
cd "$(dirname "$0")"
dotnet build src -v q -nologo
dotnet build stubs/SqlServer -v q -nologo
trap 'kill $(jobs -p) 2>/dev/null || true' EXIT
dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll sql/schema.sql sql/datos.sql &
fastcgi-mono-server4 --applications=/:src --socket=tcp:127.0.0.1:9000 &
nginx -p "$PWD/" -c nginx.conf -e stderr &
for i in $(seq 120); do
  curl -sf -o /dev/null http://127.0.0.1:8088/WebForm1.aspx && break
  sleep 1
done
if [ "$1" = test ]; then
  dotnet test tests
else
  echo "Abra http://127.0.0.1:8088/default.aspx (Ctrl+C para detener)"
  wait
fi
