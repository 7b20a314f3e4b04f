#!/bin/sh
# Builds every project, then runs every test under Xvfb with Mono, in a profile of its own
# (HOME, ALLUSERSPROFILE and so the registry) with the stand-ins of stubs/.
set -e
cd "$(dirname "$0")"
dotnet build SoundPackager.slnx
root="$(pwd)"
profile="$(mktemp -d)"
status=0
for tests in \
  WBOCXLib/tests/bin/Debug/net48/WBOCXLib.Tests.dll \
  JalmetroBuilder/tests/bin/Debug/net48/JalmetroBuilder.Tests.dll \
  SoundPackager/tests/bin/Debug/net48/SoundPackager.Tests.dll
do
  HOME="$profile" ALLUSERSPROFILE="$profile/AllUsers" SOUNDPACKAGER_OPENED="$profile/opened.txt" \
  ALSA_CONFIG_PATH="$root/stubs/asound.conf" PATH="$root/stubs/bin:$PATH" MONO_IOMAP=all \
    timeout 1200 xvfb-run -a mono "$(dirname "$tests")/xunit.console.exe" "$tests" -noshadow || status=1
done
rm -rf "$profile"
exit $status
