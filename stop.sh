#!/bin/bash
# Stops what start.sh started (all of it, or the services named).
cd "$(dirname "$0")"
for s in ${@:-sqlserver}; do
  if [ -f run/$s.pid ]; then kill $(cat run/$s.pid) 2>/dev/null; rm -f run/$s.pid; fi
done
exit 0
