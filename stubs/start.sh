#!/usr/bin/env bash
# The start command: builds the installer and the KillMipmaps stand-in, lays out a fresh copy of the
# stand-in archive and the stand-in simulators in a temporary folder (the installer deletes archive
# files on exit, so never the repo's own copy), and starts Installer.exe from the archive copy.
set -eu
repo=$(cd "$(dirname "$0")/.." && pwd)
work=$(mktemp -d /tmp/fs_installer.XXXXXX)

dotnet build "$repo/src/FSInstaller.vbproj" -nologo -v q -o "$work/build"
dotnet build "$repo/stubs/KillMipmaps/KillMipmaps.vbproj" -nologo -v q -o "$work/build"
cp -r "$repo/stubs/archive" "$work/archive"
cp "$work/build/Installer.exe" "$work/build/Installer.exe.config" "$work/build/DotNetZip.dll" "$work/build/KillMipmaps.exe" "$work/archive/"
mkdir "$work/sim"
bash "$repo/stubs/make_sim.sh" "$work/sim"
echo "Archive: $work/archive   Simulators: $work/sim"

cd "$work/archive"
export MONO_IOMAP=all XDG_CONFIG_HOME="$work/sim\\AppData\\Roaming\\"
if [ -n "${DISPLAY:-}" ]; then exec mono Installer.exe; else exec xvfb-run -a mono Installer.exe; fi
