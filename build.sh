#!/bin/bash
# Builds the web app (with the ADODB and AjaxControlToolkit stand-ins) into src/bin, and copies
# the browser libraries from node_modules into src/js/lib.
set -e
cd "$(dirname "$0")"
dotnet build src/App.vbproj -nologo -v q
mkdir -p src/js/lib
cp -r node_modules/bootstrap/dist/. src/js/lib/bootstrap/
cp node_modules/jquery/dist/jquery.min.js src/js/lib/
