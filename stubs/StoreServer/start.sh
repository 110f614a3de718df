#!/bin/bash
# Store stand-in: builds it and starts it in the background on 127.0.0.1 (STORESERVER_PORT, 8091),
# answering from a fresh copy of stubs/StoreServer/orders in STORESERVER_DATA (default: a temporary
# folder; a test places an order by adding its file there) and writing uploads to STORESERVER_UPLOADS
# (default: a temporary folder). Needs the .NET SDK.
set -e
here="$(cd "$(dirname "$0")" && pwd)"
port="${STORESERVER_PORT:-8091}"
export STORESERVER_UPLOADS="${STORESERVER_UPLOADS:-${TMPDIR:-/tmp}/storeserver-uploads}"
data="${STORESERVER_DATA:-${TMPDIR:-/tmp}/storeserver-data}"
dotnet build "$here/StoreServer.vbproj" -v q -nologo -clp:NoSummary -o "$here/bin/run" >/dev/null
if ! (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; then
  rm -rf "$data" && cp -r "$here/orders" "$data"
  nohup dotnet "$here/bin/run/StoreServerStandIn.dll" "$port" "$data" >"$STORESERVER_UPLOADS.log" 2>&1 &
  echo $! >"$STORESERVER_UPLOADS.pid"
  for i in $(seq 50); do (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && break; sleep 0.2; done
fi
echo "Store stand-in on 127.0.0.1:$port (uploads in $STORESERVER_UPLOADS)"
