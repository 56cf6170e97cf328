#!/usr/bin/env bash
# Builds and starts the program under Mono, with the site stand-in (stubs/SiteStub serving
# stubs/site) answering every web address the program names through http_proxy.
set -e
cd "$(dirname "$0")"
port=${PORT:-18080}
dotnet build -nologo -v q src/II.vbproj
dotnet build -nologo -v q stubs/SiteStub/SiteStub.vbproj
mono stubs/SiteStub/bin/Debug/net48/SiteStub.exe stubs/site "$port" &
trap "kill $!" EXIT
PATH="$PWD/stubs:$PATH" http_proxy=http://127.0.0.1:$port MONO_IOMAP=all FONTCONFIG_FILE="$PWD/stubs/fonts.conf" \
    mono src/bin/Debug/net48/II.exe
