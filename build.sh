#!/bin/bash
# Builds everything: the Win32 stand-in library, the framework, both add-ons, the stand-ins and the tests.
set -e
cd "$(dirname "$0")"
make -s -C stubs/win32
for p in 001_ObroVikIE/ObroVik.IE.Tests/ObroVik.IE.Tests.csproj \
         002_EasyTHIX/EasyTHIX.Tests/EasyTHIX.Tests.vbproj \
         003_zalvitor/zalvitor.Tests/zalvitor.Tests.vbproj \
         stubs/IEHost/IEHost.csproj \
         stubs/DesignHost/DesignHost.csproj; do
  [ -f "$p" ] && dotnet build "$p" -nologo -v q -clp:NoSummary
done
