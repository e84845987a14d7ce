#!/bin/bash
# Builds the web app (with the ADODB and AjaxControlToolkit stand-ins) into src/bin.
set -e
cd "$(dirname "$0")"
dotnet build src/App.vbproj -nologo -v q
