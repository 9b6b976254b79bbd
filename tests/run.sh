#!/usr/bin/env bash
# Builds the plug-in, the host stand-in and the tests, then runs the tests under Mono inside Xvfb.
# Ends with the line "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")/.."
dotnet build ToolPac.sln -v q -nologo 2>&1 | grep -E "error|Warn|Elapsed" | sort -u
[ "${PIPESTATUS[0]}" -eq 0 ] || { echo "build failed"; echo "0 passed, 1 failed"; exit 1; }
runner=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48 2>/dev/null | head -1)
export MONO_BROWSER_ENGINE=webkit  # the engine stand-in in tests/bin/Debug (stubs/MonoWebKit)
mkdir -p "$HOME/Desktop"  # Mono's file dialogs fall back to the user's Desktop folder, as a desktop session has it
export BROWSER=true  # a report handed to the desktop's opener (xdg-open) starts no browser during the tests
xvfb-run -a bash -c 'jwm >/dev/null 2>&1 & exec "$@"' jwm mono "$runner/xunit.console.exe" tests/bin/Debug/ToolPac.Tests.dll -noshadow -xml tests/bin/results.xml "$@" </dev/null
rc=$?
python3 - <<'PY'
import xml.etree.ElementTree as ET
try:
    a = ET.parse('tests/bin/results.xml').getroot().find('assembly')
    print(f"{a.get('passed')} passed, {int(a.get('failed')) + int(a.get('errors') or 0)} failed")
except Exception:
    print("0 passed, 1 failed")
PY
exit $rc
