#!/usr/bin/env bash
# Builds every assembly of the suite, side by side, into build/.
set -euo pipefail
cd "$(dirname "$0")"
for project in \
    stubs/RevitHost/RevitHost.csproj \
    stubs/Excel/Excel.csproj \
    stubs/Skinner/Skinner.csproj \
    002_RevitGARRILOR/src/RevitGARRILOR.vbproj \
    005_Revit/src/Ribbon.csproj \
    001_RevitGARRILOR/src/RevitGARRILOR.vbproj \
    003_RevitGARRILOR/src/RevitGARRILOR.vbproj \
    004_RFToolsWebUpdater/src/RFToolsWebUpdater.vbproj
do
    dotnet build "$project" -nologo -v q -clp:ErrorsOnly
done
