#!/usr/bin/env bash
# Builds every part that is in (build.proj), then runs the VB xunit tests under Mono inside Xvfb.
# TEST_PARTS="Infrastructure;Helper" builds only the test project with those test folders (and what they reference);
# RVX_OUT=/some/dir puts bin and obj there (see Directory.Build.props). Extra arguments go to the xunit runner.
set -e
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
if [ -n "$TEST_PARTS" ]; then
  dotnet build tests/Renvarex.Tests.vbproj -nologo -v:q -clp:ErrorsOnly "-p:TestParts=${TEST_PARTS//;/%3B}"
else
  dotnet build build.proj -nologo -v:q -clp:ErrorsOnly
fi
bin=tests/bin/Debug/net48
[ -n "$RVX_OUT" ] && bin="$RVX_OUT/main/Renvarex.Tests/bin/Debug/net48"
runner="$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48" -name xunit.console.exe | head -1)"
out="$(mktemp -d)"
set +e
xvfb-run -a mono "$runner" "$bin/Renvarex.Tests.dll" -parallel none -noshadow -nologo -xml "$out/results.xml" "$@"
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
