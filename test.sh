#!/usr/bin/env bash
# Builds every project of MiteRio.sln and runs the VB and C# test assemblies under Mono and Xvfb.
# Ends with one line "N passed, N failed"; exits non-zero when a test fails.
set -euo pipefail
cd "$(dirname "$0")"
[ -x db/start.sh ] && db/start.sh
dotnet build MiteRio.sln -v q -nologo
# The console runner runs from bin/ in its own AppDomain-less process: the programs find their
# settings next to the exes, and Mono can hang unloading a test AppDomain.
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/xunit.runner.console/2.9.3/tools/net48"
cp "$runner"/xunit.console.exe "$runner"/xunit.console.exe.config "$runner"/xunit.runner.*.dll bin/
mkdir -p bin/testresults
export MONO_IOMAP=all
status=0
for dll in bin/MiteRio.VbTests.dll bin/MiteRio.CsTests.dll; do
  [ -f "$dll" ] || continue
  name=$(basename "$dll" .dll)
  (cd bin && timeout 900 xvfb-run -a mono xunit.console.exe "$name.dll" -noshadow -parallel none -appdomains denied -xml "testresults/$name.xml") || status=1
done
python3 - <<'PY'
import glob, xml.etree.ElementTree as ET
p = f = 0
for x in glob.glob("bin/testresults/*.xml"):
    for a in ET.parse(x).getroot().iter("assembly"):
        p += int(a.get("passed", 0)); f += int(a.get("failed", 0)) + int(a.get("errors", 0))
print(f"{p} passed, {f} failed")
PY
exit $status
