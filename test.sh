#!/bin/sh
# Builds everything and runs all tests (Mono, Xvfb, German culture): see README.md.
set -e
cd "$(dirname "$0")"
dotnet build WaBiLa.sln -nologo -v q
export LANG=de_DE.UTF-8 LC_ALL=de_DE.UTF-8 MONO_IOMAP=all
# Mono's file dialog starts in ~/Desktop and stops with a message while that folder is missing.
mkdir -p "$HOME/Desktop"
RUNNER="$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48" -name xunit.console.exe)"
xvfb-run -a mono "$RUNNER" tests/WaBiLa.Tests/bin/Debug/net48/WaBiLa.Tests.dll tests/FlexReport.Tests/bin/Debug/net48/FlexReport.Tests.dll -noshadow -parallel none
