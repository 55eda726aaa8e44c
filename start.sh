#!/usr/bin/env bash
# Builds PrivaTo and starts it (needs an X display; under Xvfb set DISPLAY).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build src/PrivaTo.vbproj
exec mono src/bin/Debug/net48/PrivaTo.exe
