#!/usr/bin/env bash
# Builds the program and the tests, then runs them with NUnit's console under Mono. The runner is
# copied beside the tests so that the program's folder (Application.StartupPath) is tests/bin.
set -eu
cd "$(dirname "$0")/.."
dotnet build tests/BribeNia.Tests.vbproj -nologo -v quiet
cp -r "$HOME/.nuget/packages/nunit.consolerunner/3.16.3/tools/." bin/CNetWinInetCmd.exe tests/bin/
cd tests/bin
MONO_IOMAP=all mono nunit3-console.exe BribeNia.Tests.dll --inprocess --domain=None --noresult "$@"
