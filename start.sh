#!/usr/bin/env bash
# Builds and starts the program under Mono on the current display ($DISPLAY), as a user starts
# it: DebugMode on, so that licence requests go to the licence-server stand-in, which this
# script starts on 127.0.0.1:8080 before the program and stops after it. Arguments (such as -ui)
# are handed to the program.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build stubs/LicenseServer -nologo -v q
app=src/bin/Debug/net48

# The application setting DebugMode, True.
perl -0pi -e 's|(<setting name="DebugMode" serializeAs="String">\s*<value>)False|${1}True|' "$app/AppActivation.exe.config"

# The activation data file, where the program reads it: <CommonApplicationData>, /usr/share under Mono.
data="/usr/share/Contoso Software/S-Ultra PDF Image Replacer"
mkdir -p "$data"
[ -f "$data/Config-All.xdta" ] || cp "$app/Config-All.xdta" "$data/"

mono stubs/LicenseServer/bin/Debug/net48/LicenseServer.exe "$data/Config-All.xdta" &
server=$!
trap 'kill $server 2>/dev/null' EXIT
cd "$app"
MONO_IOMAP=all mono AppActivation.exe "$@"
