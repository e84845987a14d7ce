#!/bin/bash
# (Re)loads the eLeave database from db/*.sql: a reload brings it back to the seed, and removes
# the signature images that approvals stored under src/images/Signature.
set -e
cd "$(dirname "$0")"
DB=$(sed -n 's/.*key="Database" value="\([^"]*\)".*/\1/p' ../src/Web.config)
cat schema.sql seed.sql | su postgres -c "PGOPTIONS=--client-min-messages=warning psql -v ON_ERROR_STOP=1 -q -d $DB -v owner=$DB" >/dev/null
find ../src/images/Signature -type f -delete 2>/dev/null || true
