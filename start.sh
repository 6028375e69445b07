#!/usr/bin/env bash
# Builds, starts the ZENNETIX unit stand-in, then the program; the stand-in stops when the program
# closes. Arguments go to the stand-in (--address, --port, --name, --format). With UNIT_NETNS set,
# the stand-in runs in that network namespace (see README.md).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build ZENNETIX.slnx -nologo -v q
${UNIT_NETNS:+ip netns exec "$UNIT_NETNS"} mono stubs/ZennetixUnit/bin/Debug/net48/ZennetixUnit.exe "$@" &
unit=$!
trap 'kill $unit' EXIT
mono CYVETRO/bin/Debug/net48/CYVETRO.exe
