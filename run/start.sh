#!/bin/bash
# Builds torriZa and starts it with everything it needs, all on 127.0.0.1: MariaDB loaded from db/ (port 13306),
# the SQL Server stand-in (port 11433), mono-fastcgi-server4 (port 9000) and nginx (http://127.0.0.1:8080/).
# run/stop.sh stops them.
set -e
cd "$(dirname "$0")/.."
ROOT="$PWD"; RUN="$ROOT/.run"
bash run/stop.sh
mkdir -p "$RUN"
dotnet build src/torriZa.vbproj -nologo -v q
[ -f stubs/SqlServer/SqlServer.vbproj ] && dotnet build stubs/SqlServer/SqlServer.vbproj -nologo -v q
bash run/mariadb.sh start
if [ -f stubs/SqlServer/bin/SqlServer.exe ]; then
  mono stubs/SqlServer/bin/SqlServer.exe 11433 "Server=127.0.0.1;Port=13306;User ID=torriza;Password=torriza;AllowUserVariables=true" >"$RUN/sqlserver.log" 2>&1 &
  echo $! > "$RUN/sqlserver.pid"
fi
export MONO_IOMAP=all
fastcgi-mono-server4 /applications=/:"$ROOT/src/" /socket=tcp:127.0.0.1:9000 /logfile="$RUN/fastcgi.log" >"$RUN/fastcgi.out" 2>&1 &
echo $! > "$RUN/fastcgi.pid"
sed -e "s|@RUN@|$RUN|g" -e "s|@SRC@|$ROOT/src|g" run/nginx.conf > "$RUN/nginx.conf"
nginx -c "$RUN/nginx.conf"
for i in $(seq 1 120); do
  curl -sf -o /dev/null -m 60 "http://127.0.0.1:8080/ForeignVehicle.asmx?wsdl" && break; sleep 0.5
done
echo "torriZa is served at http://127.0.0.1:8080/ (stop with: bash run/stop.sh)"
