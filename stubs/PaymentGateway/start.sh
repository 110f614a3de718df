#!/bin/bash
# Payment gateway stand-in: builds it and starts it in the background on 127.0.0.1 (port
# PAYMENT_GATEWAY_PORT, default 14350). Needs the .NET SDK.
set -e
here="$(cd "$(dirname "$0")" && pwd)"
port="${PAYMENT_GATEWAY_PORT:-14350}"
dotnet build "$here/PaymentGateway.vbproj" -v q -nologo -clp:NoSummary -o "$here/bin/run" >/dev/null
if ! (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; then
  nohup dotnet "$here/bin/run/PaymentGatewayStandIn.dll" "$port" >"${TMPDIR:-/tmp}/payment-standin.log" 2>&1 &
  echo $! >"${TMPDIR:-/tmp}/payment-standin.pid"
  for i in $(seq 50); do (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && break; sleep 0.2; done
fi
echo "Payment gateway stand-in on 127.0.0.1:$port"
