#!/usr/bin/env bash
# Starts ToolPac in the BricsCAD host stand-in: ./start.sh [drawing file]  (build first: bash tests/run.sh or dotnet build ToolPac.sln)
here="$(cd "$(dirname "$0")" && pwd)"
# The plug-in's folder goes on PATH: commands start the helper programs beside ToolPac.dll by name (imagvect.exe).
PATH="$here/001_ToolPac/src/bin/Debug:$PATH" exec xvfb-run -a mono "$here/stubs/BricsCAD/bin/Debug/BricsCAD.exe" "$here/001_ToolPac/src/bin/Debug/ToolPac.dll" "$@"
