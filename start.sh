#!/usr/bin/env bash
# Starts the host example on a model file and a command class, e.g.
#   ./start.sh model.xml Revit.GARRILOR.UpdateShowSelection
#   ./start.sh model.xml 2014AddIns.dll Revit.GARRILOR.Create3DViews LevelOnly
# Builds first when build/ is missing; uses the user's display, or Xvfb when there is none.
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
[ -f "$here/build/RevitHost.exe" ] || "$here/build.sh"
export MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then
    exec mono "$here/build/RevitHost.exe" "$@"
else
    exec xvfb-run -a mono "$here/build/RevitHost.exe" "$@"
fi
