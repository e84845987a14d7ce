#!/bin/bash
# Builds and starts eLeave.
set -e
cd "$(dirname "$0")"
./build.sh
