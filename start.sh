#!/usr/bin/env bash
# Builds and starts the site on 127.0.0.1:$PORT (default 8080): the stand-in from stubs/ serving the ads
# in $ADS (default stubs/ads), fastcgi-mono-server4 sending its outside calls there, and nginx in front.
# Stays in the foreground; Ctrl-C or TERM stops all three.
set -e
cd "$(dirname "$0")"
PORT=${PORT:-8080}
ADS=${ADS:-stubs/ads}
run=$PWD/.run/$PORT
mkdir -p "$run"
dotnet build src/NortaZa.vbproj -nologo -v q
dotnet build stubs -nologo -v q
sed -e "s|@PORT@|$PORT|" -e "s|@FCGI@|$((PORT + 1))|" -e "s|@SRC@|$PWD/src|" nginx.conf > "$run/nginx.conf"
trap 'kill $pids 2>/dev/null' EXIT
trap 'exit 143' INT TERM
dotnet stubs/bin/Debug/net10.0/StandIn.dll $((PORT + 2)) "$ADS" &
pids=$!
http_proxy=http://127.0.0.1:$((PORT + 2)) fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:$((PORT + 1)) &
pids="$pids $!"
nginx -p "$run/" -c "$run/nginx.conf" &
pids="$pids $!"
wait -n
