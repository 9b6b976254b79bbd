#!/usr/bin/env bash
# Starts ToolPac in the BricsCAD host stand-in: ./start.sh [drawing file]  (build first: bash tests/run.sh or dotnet build ToolPac.sln)
here="$(cd "$(dirname "$0")" && pwd)"
export MONO_BROWSER_ENGINE=webkit  # Mono's WebBrowser takes the engine stand-in beside BricsCAD.exe (stubs/MonoWebKit)
# Mono's file dialogs need the user's Desktop folder, as a desktop session has it.
mkdir -p "$HOME/Desktop"
# The plug-in's folder goes on PATH: commands start the helper programs beside ToolPac.dll by name (imagvect.exe).
# A window manager (jwm) runs in the Xvfb session beside the host: dialogs get title bars and are activated.
PATH="$here/001_ToolPac/src/bin/Debug:$PATH" exec xvfb-run -a bash -c 'jwm >/dev/null 2>&1 & exec "$@"' jwm mono "$here/stubs/BricsCAD/bin/Debug/BricsCAD.exe" "$here/001_ToolPac/src/bin/Debug/ToolPac.dll" "$@"
