#!/bin/bash
# Builds, then runs the tests.
set -e
cd "$(dirname "$0")"
./build.sh
