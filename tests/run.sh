#!/usr/bin/env bash
# Builds every part that is in (build.proj), then runs the VB xunit tests under Mono inside Xvfb.
# TEST_PARTS="Infrastructure;Helper" builds only the test project with those test folders (and what they reference);
# RVX_OUT=/some/dir puts bin and obj there (see Directory.Build.props). Extra arguments go to the xunit runner.
set -e
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
export PATH="$PWD/stubs/Opener:$PATH"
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
if [ $# -gt 0 ]; then
  xvfb-run -a mono "$runner" "$bin/Renvarex.Tests.dll" -parallel none -noshadow -nologo -xml "$out/results1.xml" "$@"
  rc=$?
else
  # The service tests run in a process of their own: under Mono, once 012 has called HttpUtility the process's
  # configuration system is System.Web's, and the services' appSettings can no longer be read.
  xvfb-run -a mono "$runner" "$bin/Renvarex.Tests.dll" -parallel none -noshadow -nologo -xml "$out/results1.xml" -noclass Renvarex.Tests.ServicesTests
  rc=$?
  if grep -q "ServicesTests" "$bin/Renvarex.Tests.dll" 2>/dev/null; then
    xvfb-run -a mono "$runner" "$bin/Renvarex.Tests.dll" -parallel none -noshadow -nologo -xml "$out/results2.xml" -class Renvarex.Tests.ServicesTests
    rc2=$?
    [ $rc -eq 0 ] && rc=$rc2
  fi
fi
set -e
python3 - "$out" <<'PY'
import sys, glob, xml.etree.ElementTree as ET
n = {'passed': 0, 'failed': 0, 'skipped': 0}
files = glob.glob(sys.argv[1] + '/results*.xml')
for f in files:
    for a in ET.parse(f).getroot().findall('assembly'):
        for k in n:
            n[k] += int(a.get(k) or 0)
print(f"{n['passed']} passed, {n['failed']} failed, {n['skipped']} skipped" if files else "no test results")
PY
exit $rc
