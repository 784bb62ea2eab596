#!/usr/bin/env bash
# Starts the program: the host example (stubs/Host) under Mono. Arguments go to the host,
# e.g. ./start.sh --mobile, or ./start.sh --project DIR --save DIR/index.pag --exit
set -e
cd "$(dirname "$0")"
host=stubs/Host/bin/Debug/Host.exe
[ -f "$host" ] || dotnet build stubs/Host/Host.csproj -nologo -v q -clp:ErrorsOnly
export MONO_IOMAP=all
# The web-service stand-in (stubs/WebServices) on this machine; it exits with the host.
[ -f stubs/WebServices/bin/Debug/WebServices.exe ] || dotnet build stubs/WebServices/WebServices.csproj -nologo -v q -clp:ErrorsOnly
mono stubs/WebServices/bin/Debug/WebServices.exe 8765 $$ &
export WEBSERVICES_STANDIN=http://127.0.0.1:8765
exec mono "$host" "$@"
