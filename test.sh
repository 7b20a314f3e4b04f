#!/bin/sh
# Builds every project, then runs every test under Xvfb with Mono.
set -e
cd "$(dirname "$0")"
dotnet build SoundPackager.slnx
packages="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')"
runner="$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
export MONO_IOMAP=all
xvfb-run -a mono "$runner" \
  001_WBOCXLib/tests/bin/Debug/net48/WBOCXLib.Tests.dll \
  003_JalmetroBuilder/tests/bin/Debug/net48/JalmetroBuilder.Tests.dll \
  -noshadow
