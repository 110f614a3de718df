#!/bin/bash
# Intacct gateway stand-in: builds it and starts it in the background on 127.0.0.1 (port INTACCT_PORT,
# default 14340) with the data of company.xml. Needs the .NET SDK.
set -e
here="$(cd "$(dirname "$0")" && pwd)"
port="${INTACCT_PORT:-14340}"
dotnet build "$here/IntacctGateway.vbproj" -v q -nologo -clp:NoSummary -o "$here/bin/run" >/dev/null
if ! (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; then
  nohup dotnet "$here/bin/run/IntacctGatewayStandIn.dll" "$port" >"${TMPDIR:-/tmp}/intacct-standin.log" 2>&1 &
  echo $! >"${TMPDIR:-/tmp}/intacct-standin.pid"
  for i in $(seq 50); do (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && break; sleep 0.2; done
fi
echo "Intacct gateway stand-in on 127.0.0.1:$port"
