#!/usr/bin/env bash
# Starts the program: the host example (stubs/Host) under Mono. Arguments go to the host,
# e.g. ./start.sh --mobile, or ./start.sh --project DIR --save DIR/index.pag --exit
set -e
cd "$(dirname "$0")"
host=stubs/Host/bin/Debug/Host.exe
[ -f "$host" ] || dotnet build stubs/Host/Host.csproj -nologo -v q -clp:ErrorsOnly
export MONO_IOMAP=all
exec mono "$host" "$@"
