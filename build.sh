#!/usr/bin/env bash
# Construit ZENBENO (src/bin/Debug), ses stand-ins .NET et les tests.
set -e
cd "$(dirname "$0")"
dotnet build src/ZENBENO.vbproj -nologo -v q
dotnet build stubs/mono-webkit/mono-webkit.vbproj -nologo -v q -c Release -o stubs/mono-webkit/bin
dotnet build stubs/webstub/webstub.vbproj -nologo -v q -c Release -o stubs/webstub/bin
[ "$1" = "--tests" ] && dotnet build tests/ZENBENO.Tests/ZENBENO.Tests.vbproj -nologo -v q
true
