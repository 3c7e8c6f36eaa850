#!/usr/bin/env bash
# Stand-in for the simulators the installer installs into (FS9 and FSX are host programs that can't
# be had here): plain folders with placeholder exes, made on demand.
# Usage: bash stubs/make_sim.sh DIR
# Makes DIR/FS9 and DIR/FSX (Addon Scenery, Scenery\World\scenery, Effects, aircraft folders, FS9's
# scenery.cfg), an FSX profile with Microsoft\FSX\scenery.cfg and FSX.cfg under DIR/AppData/Roaming
# (reached with XDG_CONFIG_HOME="DIR\AppData\Roaming\"), and points the registry values the installer
# reads (Flight Simulator\9.0 "EXE Path", Flight Simulator\10.0 "SetupPath") at these folders in
# Mono's registry.
set -eu
dir=$(cd "$1" && pwd)

library() { # scenery.cfg with the default areas, CRLF line ends as the simulators write them
  printf '%s\r\n' "[General]" "Title=$1 World Scenery" "Clean_on_Exit=TRUE" "" \
    "[Area.001]" "Title=Default Terrain" "Local=Scenery\\World" "Layer=1" "Active=TRUE" "Required=TRUE" "" \
    "[Area.002]" "Title=Addon Scenery" "Local=Addon Scenery" "Layer=2" "Active=TRUE" "Required=FALSE"
}

mkdir -p "$dir/FS9/Addon Scenery" "$dir/FS9/Scenery/World/scenery" "$dir/FS9/Effects" "$dir/FS9/Aircraft" \
  "$dir/FSX/Addon Scenery" "$dir/FSX/Scenery/World/scenery" "$dir/FSX/Effects" "$dir/FSX/SimObjects/Airplanes" \
  "$dir/AppData/Roaming/Microsoft/FSX"
echo "Placeholder for the FS9 program." > "$dir/FS9/FS9.exe"
echo "Placeholder for the FSX program." > "$dir/FSX/FSX.exe"
library FS9 > "$dir/FS9/scenery.cfg"
library FSX > "$dir/AppData/Roaming/Microsoft/FSX/scenery.cfg"
printf '%s\r\n' "[Main]" "User Objects=Airplane, Helicopter" "SimObjectPaths.0=SimObjects\\Airplanes" \
  "SimObjectPaths.1=SimObjects\\Rotorcraft // default helicopters" > "$dir/AppData/Roaming/Microsoft/FSX/FSX.cfg"

csharp -e "var games = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@\"Software\\Microsoft\\Microsoft Games\");
games.CreateSubKey(@\"Flight Simulator\\9.0\").SetValue(\"EXE Path\", @\"$dir/FS9\");
games.CreateSubKey(@\"Flight Simulator\\10.0\").SetValue(\"SetupPath\", @\"$dir/FSX\");"
