#!/usr/bin/env bash
# Starts OBNEDOR (default) or ReadGedcom as a user runs them here: under Mono with MONO_IOMAP=all
# on the display in $DISPLAY. First it prepares the data folder as an installer would: it makes
# it, and copies in what the program reads there but never writes, where missing.
set -e
here="$(cd "$(dirname "$0")" && pwd)"
bin="$here/001_OBNEDOR/src/bin/Debug/net48"
[ -f "$bin/OBNEDOR.exe" ] || dotnet build "$here/001_OBNEDOR/src/OBNEDOR.vbproj" >/dev/null
data="${XDG_CONFIG_HOME:-$HOME/.config}/OBNEDOR"
mkdir -p "$data/families" "$data/upload"
cp -rn "$bin/setup/." "$data/"
export MONO_IOMAP=all
case "${1:-obnedor}" in
    obnedor) exec mono "$bin/OBNEDOR.exe" ;;
    readgedcom) exec mono "$bin/ReadGedcom.exe" ;;
    *) echo "usage: start.sh [obnedor|readgedcom]" >&2; exit 2 ;;
esac
