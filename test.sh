#!/usr/bin/env bash
# Builds the site and the tests, and runs every test (the tests start their own copy of the site).
set -eu
cd "$(dirname "$0")"
dotnet build tests/WEBJWGL20.Tests.vbproj -nologo -v q -clp:ErrorsOnly
mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe tests/bin/WEBJWGL20.Tests.dll -noappdomain "$@"
