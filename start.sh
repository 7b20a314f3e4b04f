#!/bin/sh
# Starts SoundPackager under Mono with the stand-ins from stubs/ (see README): builds it and the
# registry seed, seeds the Windows sound scheme into the Mono registry on the first start, then
# runs the program, under Xvfb when there is no display. Arguments are passed to SoundPackager.
set -e
here="$(cd "$(dirname "$0")" && pwd)"

# Builds quietly: the build's output is shown only when it fails.
build() {
    log="$(dotnet build -nologo -v q "$1" 2>&1)" || { printf '%s\n' "$log" >&2; exit 1; }
}
build "$here/SoundPackager/src/SoundPackager.vbproj"
build "$here/stubs/RegistrySeed/RegistrySeed.vbproj"

export MONO_IOMAP=all
export ALSA_CONFIG_PATH="$here/stubs/asound.conf"
export PATH="$here/stubs/bin:$PATH"
export ALLUSERSPROFILE="${ALLUSERSPROFILE:-$HOME/.soundpackager/AllUsers}"

# Seeds HKCU\AppEvents\Schemes (kept in ~/.mono/registry) only when it does not exist yet.
mono "$here/stubs/RegistrySeed/bin/Debug/net48/RegistrySeed.exe" "$HOME/.soundpackager/Media"

if [ -z "$DISPLAY" ]; then
    exec xvfb-run -a mono "$here/SoundPackager/src/bin/Debug/net48/SoundPackager.exe" "$@"
fi
exec mono "$here/SoundPackager/src/bin/Debug/net48/SoundPackager.exe" "$@"
