#!/usr/bin/env bash
# Stand-in for the simulators the installer installs into (FS9, FSX and Prepar3D v1 and v2 are host
# programs that can't be had here): plain folders with placeholder exes, made on demand.
# Usage: bash stubs/make_sim.sh DIR
# Makes DIR/FS9, DIR/FSX, DIR/P3Dv1 and DIR/P3Dv2 (Addon Scenery, Scenery\World\scenery, Effects,
# aircraft folders, FS9's scenery.cfg), a profile under DIR/AppData/Roaming (reached with
# XDG_CONFIG_HOME="DIR\AppData\Roaming\") with Microsoft\FSX\scenery.cfg and FSX.cfg, Lockheed
# Martin\Prepar3d[ v2]\scenery.cfg and Lockheed Martin\Prepar3D[ v2]\Prepar3D.cfg (spelled as the
# installer looks for them), and points the registry values the installer reads (Flight
# Simulator\9.0 "EXE Path", Flight Simulator\10.0, LockheedMartin\Prepar3D and Lockheed
# Martin\Prepar3D v2 "SetupPath") at these folders in Mono's registry.
set -eu
dir=$(cd "$1" && pwd)
profile="$dir/AppData/Roaming"

library() { # scenery.cfg with the default areas, CRLF line ends as the simulators write them
  printf '%s\r\n' "[General]" "Title=$1 World Scenery" "Clean_on_Exit=TRUE" "" \
    "[Area.001]" "Title=Default Terrain" "Local=Scenery\\World" "Layer=1" "Active=TRUE" "Required=TRUE" "" \
    "[Area.002]" "Title=Addon Scenery" "Local=Addon Scenery" "Layer=2" "Active=TRUE" "Required=FALSE"
}
simcfg() { # the simulator's cfg with its [Main] aircraft folders
  printf '%s\r\n' "[Main]" "User Objects=Airplane, Helicopter" "SimObjectPaths.0=SimObjects\\Airplanes" \
    "SimObjectPaths.1=SimObjects\\Rotorcraft // default helicopters"
}

mkdir -p "$dir/FS9/Addon Scenery" "$dir/FS9/Scenery/World/scenery" "$dir/FS9/Effects" "$dir/FS9/Aircraft" \
  "$profile/Microsoft/FSX" "$profile/Lockheed Martin/Prepar3d" "$profile/Lockheed Martin/Prepar3d v2" \
  "$profile/Lockheed Martin/Prepar3D" "$profile/Lockheed Martin/Prepar3D v2"
for sim in FSX P3Dv1 P3Dv2; do
  mkdir -p "$dir/$sim/Addon Scenery" "$dir/$sim/Scenery/World/scenery" "$dir/$sim/Effects" "$dir/$sim/SimObjects/Airplanes"
done
echo "Placeholder for the FS9 program." > "$dir/FS9/FS9.exe"
echo "Placeholder for the FSX program." > "$dir/FSX/FSX.exe"
echo "Placeholder for the Prepar3D v1 program." > "$dir/P3Dv1/Prepar3D.exe"
echo "Placeholder for the Prepar3D v2 program." > "$dir/P3Dv2/Prepar3D.exe"
library FS9 > "$dir/FS9/scenery.cfg"
library FSX > "$profile/Microsoft/FSX/scenery.cfg"
library "Prepar3D v1" > "$profile/Lockheed Martin/Prepar3d/scenery.cfg"
library "Prepar3D v2" > "$profile/Lockheed Martin/Prepar3d v2/scenery.cfg"
simcfg > "$profile/Microsoft/FSX/FSX.cfg"
simcfg > "$profile/Lockheed Martin/Prepar3D/Prepar3D.cfg"
simcfg > "$profile/Lockheed Martin/Prepar3D v2/Prepar3D.cfg"

csharp -e "var software = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(\"Software\");
var games = software.CreateSubKey(@\"Microsoft\\Microsoft Games\");
games.CreateSubKey(@\"Flight Simulator\\9.0\").SetValue(\"EXE Path\", @\"$dir/FS9\");
games.CreateSubKey(@\"Flight Simulator\\10.0\").SetValue(\"SetupPath\", @\"$dir/FSX\");
software.CreateSubKey(@\"LockheedMartin\\Prepar3D\").SetValue(\"SetupPath\", @\"$dir/P3Dv1\");
software.CreateSubKey(@\"Lockheed Martin\\Prepar3D v2\").SetValue(\"SetupPath\", @\"$dir/P3Dv2\");"
