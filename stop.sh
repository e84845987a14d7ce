#!/bin/bash
# Stops what start.sh started.
cd "$(dirname "$0")"
[ -f run/nginx.pid ] && nginx -p "$(pwd)/" -c conf/nginx.conf -s stop 2>/dev/null
for s in fastcgi mail sqlserver; do
  if [ -f run/$s.pid ]; then kill $(cat run/$s.pid) 2>/dev/null; rm -f run/$s.pid; fi
done
sleep 0.5
exit 0
