#!/bin/bash
# Installs what the machine needs to build, start and test eLeave (run as root).
set -e
cd "$(dirname "$0")"
export DEBIAN_FRONTEND=noninteractive
apt-get update -qq
apt-get install -y -qq curl mono-runtime mono-fastcgi-server4 libmono-system-data4.0-cil \
  libmono-system-web-extensions4.0-cil libmono-system-drawing4.0-cil libmono-i18n-west4.0-cil nginx-light \
  postgresql python3-aiosmtpd >/dev/null
npm install --no-audit --no-fund --silent
