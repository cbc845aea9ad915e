#!/usr/bin/env bash
# Starts EvroVio with its stand-ins: the License Central gateway (stubs/LicenseCentralGateway) on
# 127.0.0.1, cmu32.exe (stubs/cmu32) where the program looks for it, and the CodeMeter API
# (stubs/CodeMeter, its data CodeMeterData.xml beside EvroVio.exe). Arguments go to EvroVio,
# e.g. -c049 (German culture) or -c044 (invariant culture).
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1
for project in 001_EvroVio/src/EvroVio.csproj stubs/cmu32/cmu32.csproj stubs/LicenseCentralGateway/LicenseCentralGateway.csproj; do
  dotnet build "$project" -nologo -v q >/dev/null
done
# The status bar needs the host name to resolve to an IPv4 address.
getent ahostsv4 "$(hostname)" >/dev/null || echo "127.0.1.1 $(hostname)" >> /etc/hosts || true

mono stubs/LicenseCentralGateway/bin/Debug/net48/LicenseCentralGateway.exe &
gateway=$!
trap 'kill $gateway 2>/dev/null' EXIT

# Under Mono the program-files folders are empty strings, so cmu32.exe is looked for in the
# working folder: File.Exists takes the Windows path as one file name, starting it needs the path
# with slashes, and Mono then runs the file of that one name (its server list lands beside EvroVio.exe).
bin=001_EvroVio/src/bin/Debug/net48
mkdir -p "$bin/Codemeter/Runtime/bin"
install -m 755 stubs/cmu32/bin/Debug/net48/cmu32.exe stubs/cmu32/bin/Debug/net48/cmu32.exe.config "$bin/Codemeter/Runtime/bin/"
for file in cmu32.exe cmu32.exe.config; do
  ln -sf "Codemeter/Runtime/bin/$file" "$bin/Codemeter\\Runtime\\bin\\$file"
done

cd "$bin"
if [ -n "${DISPLAY:-}" ]; then mono EvroVio.exe "$@"; else xvfb-run -a mono EvroVio.exe "$@"; fi
