#!/usr/bin/env bash
# Builds every part that is in (build.proj), then runs the VB xunit tests under Mono inside Xvfb.
set -e
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build build.proj -nologo -v:q -clp:ErrorsOnly
runner="$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48" -name xunit.console.exe | head -1)"
out="$(mktemp -d)"
set +e
xvfb-run -a mono "$runner" tests/bin/Debug/net48/Renvarex.Tests.dll -parallel none -noshadow -nologo -xml "$out/results.xml" "$@"
rc=$?
set -e
python3 - "$out/results.xml" <<'PY'
import sys, xml.etree.ElementTree as ET
try:
    a = ET.parse(sys.argv[1]).getroot().find('assembly')
    print(f"{a.get('passed')} passed, {a.get('failed')} failed, {a.get('skipped')} skipped")
except Exception as e:
    print("no test results:", e)
PY
exit $rc
