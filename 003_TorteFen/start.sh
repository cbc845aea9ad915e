#!/usr/bin/env bash
# Starts TorteFen under Mono: the standalone program TorteFen.exe (Gear.Main) with its switches,
# e.g. "bash start.sh /FontSize 10 /GearTextMode 0 /Country 044", or with "host" first the example
# CAD host (HostExample.exe), which opens TorteFen through Iface.Open. Builds what is missing.
# Settings (environment):
#   TORTEFEN_DATA  folder for the shared documents (parameter and layout files) and the Mono
#                  registry that names it; default ~/.local/share/TorteFen
#   PEPS_RECORD    file the PepsApiCSharp stand-in appends every CAD command to;
#                  default $TORTEFEN_DATA/peps_commands.txt
#   PEPS_COUNTRY   the CAD host's country ("$_country", phone code) for Iface.Open; default 049
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
data=${TORTEFEN_DATA:-$HOME/.local/share/TorteFen}
export MONO_IOMAP=all MONO_REGISTRY_PATH="$data/registry"
export PEPS_RECORD="${PEPS_RECORD:-$data/peps_commands.txt}" PEPS_COUNTRY="${PEPS_COUNTRY:-049}"
# Mono has no shared-documents folder in its registry: provide the value clsGlobal.ComDocsDir reads.
key="$MONO_REGISTRY_PATH/LocalMachine/software/microsoft/windows/currentversion/explorer/shell folders"
mkdir -p "$key" "$data/CommonDocuments"
printf '<values><value name="Common Documents" type="string">%s</value></values>\n' "$data/CommonDocuments" >"$key/values.xml"
if [ "${1:-}" = host ]; then
  shift; proj=$here/HostExample/HostExample.vbproj; exe=$here/HostExample/bin/Debug/net48/HostExample.exe
else
  proj=$here/src/TorteFen.vbproj; exe=$here/src/bin/Debug/net48/TorteFen.exe
fi
[ -f "$exe" ] || dotnet build "$proj" -nologo -v q >&2
run=(mono "$exe" "$@")
[ -n "${DISPLAY:-}" ] || run=(xvfb-run -a "${run[@]}")
exec "${run[@]}"
