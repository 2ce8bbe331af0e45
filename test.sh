#!/bin/bash
# Builds every part into bin/ and runs the xunit tests under Mono and Xvfb.
# Ends with the line "N passed, N failed"; exits non-zero when the build or a test fails.
cd "$(dirname "$0")" || exit 1
export MONO_IOMAP=all PATH="$PWD/stubs/bin:$PATH"
dotnet build EasyRsGz.slnx -nologo -v q -clp:ErrorsOnly || exit 1
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
passed=0; failed=0
for dll in tests/bin/*/*.Tests.dll; do
  [ -f "$dll" ] || continue
  xml="${dll%.dll}.results.xml"; rm -f "$xml"
  timeout 1800 xvfb-run -a mono "$runner" "$dll" -noshadow -parallel none -xml "$xml"
  if [ -f "$xml" ]; then
    read -r p f < <(python3 -c 'import sys,xml.etree.ElementTree as E
a=E.parse(sys.argv[1]).getroot().findall("assembly")
print(sum(int(x.get("passed",0)) for x in a), sum(int(x.get("failed",0))+int(x.get("errors",0)) for x in a))' "$xml")
  else p=0; f=1; fi
  passed=$((passed+p)); failed=$((failed+f))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] && [ "$passed" -gt 0 ]
