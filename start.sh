#!/usr/bin/env bash
# Builds what is needed, then starts the program under Mono, with the mail client's stand-in
# (stubs/outlook) entered in Mono's registry as the installed mail client.
set -e
here=$(cd "$(dirname "$0")" && pwd)
stub=$here/stubs/outlook/bin/Debug/net48
dotnet build "$here/src" -nologo -v q
dotnet build "$here/stubs/outlook" -nologo -v q
# Windows always sets these two; Form1 reads them.
export TEMP=${TEMP:-${TMPDIR:-/tmp}} USERPROFILE=${USERPROFILE:-$HOME}
export MONO_REGISTRY_PATH=$here/stubs/outlook/bin/registry
key=$MONO_REGISTRY_PATH/LocalMachine/software/microsoft/office/11.0/outlook/installroot
mkdir -p "$key"
echo "<values><value name=\"Path\" type=\"string\">$stub/</value></values>" > "$key/values.xml"
if [ -z "$DISPLAY" ]; then set -- xvfb-run -a; fi
exec "$@" mono "$here/src/bin/Debug/net48/ProfileConfigurator.exe"
