#!/usr/bin/env bash
# Stand-in for the war game's install folder (the game itself is a host program that is not
# rebuilt here). Lays out, at the folder given, what the program reads from a game: the packs
# resource/game.pak, localization.pak and resource/entity/e1.pak (zip archives, folders listed
# before their contents), a mods folder holding one extra mod, and the start command mow.exe.
# All contents are made up, in the formats that the program's own readers parse.
# Usage: bash stubs/game/make_game.sh /path/to/game
set -euo pipefail
game=${1:?usage: make_game.sh GAME_FOLDER}
here=$(cd "$(dirname "$0")" && pwd)
stage=$(mktemp -d)
trap 'rm -rf "$stage"' EXIT
mkdir -p "$game/resource/entity" "$game/mods"
game=$(cd "$game" && pwd)

# --- game.pak: two multiplayer maps, the unit lists and the soldiers' sets -------------------
map() { # name, camera bounds, then objectives as "x y|Name"
  local d=$stage/pak/map/multi/$1; shift
  mkdir -p "$d"
  printf '; stand-in map\n{map\n\t{camera %s}\n}\n' "$1" > "$d/map"; shift
  printf '; stand-in path net\n' > "$d/map.net"
  printf '; stand-in polygons\n' > "$d/map.ply"
  cp "$here/minimap.jpg" "$d/minimap.jpg"
  { echo '{mission'
    for o in "$@"; do printf '{zone\n\t{position %s 0}\n\t{Name "%s"}\n}\n' "${o%%|*}" "${o#*|}"; done
    echo '}'; } > "$d/0.mi"
}
map steppe "0 0 2000 2000" "500 600|Farm" "1500 1400|Hill 112" "1000 1000|Crossroads"
map village "0 0 3000 2000" "800 900|Church" "2200 1100|Bridge"

u=$stage/pak/set/multiplayer/units
mkdir -p "$u"
# fields are separated by tabs, as the program's readers split them
printf '%s\n' '; stand-in multiplayer vehicles: {"type" (cost) s(side)}, guns with their tractor: ("gun" side() c1(truck) c2(gun))' \
  '{"ba64"	(100)	s(rus)}' '{"t34"	(300)	s(rus)}' '{"is2"	(500)	s(rus)}' '("zis3"	side(rus)	c1(zis5)	c2(zis3))' \
  '{"sdkfz251"	(150)	s(ger)}' '{"pz4"	(300)	s(ger)}' '{"tiger"	(600)	s(ger)}' '("pak40"	side(ger)	c1(opel)	c2(pak40))' \
  | sed 's/\\t/\t/g' > "$u/vehicles.set"
cat > "$u/squads.set" <<'SET'
; stand-in multiplayer squads: name(), side(), then c1(commander:count) c2(member:count)
{squad name(rifle) side(rus) c1(sergeant:1) c2(rifleman:3) }
{squad name(sapper) side(rus) c1(sergeant:1) c2(sapper:2) }
{squad name(marconist) side(rus) c1(rus_marconist:1) }
{squad name(grenadier) side(ger) c1(unteroffizier:1) c2(grenadier:3) }
{squad name(pioneer) side(ger) c1(unteroffizier:1) c2(pioneer:2) }
{squad name(marconist) side(ger) c1(ger_marconist:1) }
SET
breed() { # side, soldier, portrait, items...
  local d=$stage/pak/set/breed/mp/$1 f=$2 p=$3; shift 3
  mkdir -p "$d"
  { echo '{breed'; printf '\t{portrait "%s"}\n\t{inventory\n' "$p"
    for i in "$@"; do printf '\t\t{item %s}\n' "$i"; done; printf '\t}\n}\n'; } > "$d/$f.set"
}
# every nation's breed folder is there: the program copies a marconist into each
breed eng rifleman rus_soldier enfield
breed usa rifleman ger_soldier garand
breed rus sergeant rus_soldier ppsh grenade
breed rus rifleman rus_soldier mosin
breed rus sapper rus_soldier mosin mine
breed rus paratrooper paratrooper ppsh
breed ger unteroffizier ger_soldier mp40 grenade
breed ger grenadier ger_soldier kar98
breed ger pioneer ger_soldier kar98 mine
breed ger paratrooper paratrooper mp40
(cd "$stage/pak" && python3 -m zipfile -c "$game/resource/game.pak" map set)

# --- localization.pak: the names of units and squads --------------------------------------
mkdir -p "$stage/loc"
cat > "$stage/loc/desc.lng" <<'LNG'
{"ba64" "BA-64 armoured car"}
{"t34" "T-34"}
{"is2" "IS-2"}
{"zis3" "ZiS-3 gun"}
{"sdkfz251" "SdKfz 251"}
{"pz4" "Panzer IV"}
{"tiger" "Tiger"}
{"pak40" "PaK 40"}
{"rifle(rus)" "Rifle squad"}
{"sapper(rus)" "Sapper squad"}
{"marconist(rus)" "Marconist"}
{"grenadier(ger)" "Grenadier squad"}
{"pioneer(ger)" "Pioneer squad"}
{"marconist(ger)" "Marconist"}
LNG
(cd "$stage/loc" && python3 -m zipfile -c "$game/localization.pak" desc.lng)

# --- e1.pak: the vehicles' definitions (the T-34 names its crew places) --------------------
def() { mkdir -p "$stage/ent/-vehicle/$1/$2"; printf '; stand-in definition of %s\n{entity "%s"}\n' "$2" "$2" > "$stage/ent/-vehicle/$1/$2/$2.def"; }
def car ba64; def tank_medium t34; def tank_heavy is2; def cannon zis3
def btr sdkfz251; def tank_medium pz4; def tank_heavy tiger; def cannon pak40
printf '; stand-in definition of t34\n{crew_human\tplace(driver)}\n{crew_human\tplace(gunner)}\n{crew_human\tplace(charger)}\n{crew_human\tplace(commander)}\n}\n' > "$stage/ent/-vehicle/tank_medium/t34/t34.def"
(cd "$stage/ent" && python3 -m zipfile -c "$game/resource/entity/e1.pak" ./-vehicle)

# --- an extra mod for Scan\Edit: its own unit lists and names ------------------------------
m=$game/mods/red_front
mkdir -p "$m/resource/set/multiplayer/units" "$m/resource/interface/text" "$m/resource/entity"
printf '{mod\n\t{name "red_front"}\n\t{desc "Stand-in mod"}\n}\n' > "$m/mod.info"
cp "$u/vehicles.set" "$u/squads.set" "$m/resource/set/multiplayer/units/"
cp "$stage/loc/desc.lng" "$m/resource/interface/text/desc.lng"
cp -r "$stage/ent/-vehicle" "$m/resource/entity/"
cp -r "$stage/pak/map" "$m/resource/"

# --- the start command: logs the mission it finds -----------------------------------------
cat > "$game/mow.exe" <<'RUN'
#!/usr/bin/env bash
# Stand-in for the game's executable: writes game.log with each mod's generated mission.
cd "$(dirname "$0")"
{ echo "game started $(date -u +%FT%TZ) in $(pwd)"
  for mi in mods/*/resource/map/single/SPC/SPCmission/0.mi; do
    [ -f "$mi" ] || continue
    mod=${mi#mods/}; mod=${mod%%/*}
    echo "mod $mod: mission $mi, $(wc -c < "$mi") bytes"
  done; } >> game.log
RUN
chmod +x "$game/mow.exe"
echo "stand-in game laid out at $game"
