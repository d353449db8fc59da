#!/usr/bin/env bash
# Builds every part of the suite (Lanvalor.sln) and runs all test projects under Mono (screens under Xvfb).
# Ends with one line "N passed, N failed"; exits non-zero when the build or a test fails.
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
if ! dotnet build Lanvalor.sln -nologo -v q -clp:ErrorsOnly; then
  echo "build failed"; echo "0 passed, 1 failed"; exit 1
fi
if [ -x stubs/SqlServer/start-db.sh ]; then
  stubs/SqlServer/start-db.sh start || { echo "database start failed"; echo "0 passed, 1 failed"; exit 1; }
fi
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
runner="$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
passed=0; failed=0; status=0
for dll in tests/*/bin/Debug/net48/*Tests.dll; do
  [ -f "$dll" ] || continue
  xml=$(mktemp)
  xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" "$dll" -noshadow -parallel none -xml "$xml" || status=1
  read -r p f < <(python3 - "$xml" <<'PY'
import sys, xml.etree.ElementTree as ET
try:
    r = ET.parse(sys.argv[1]).getroot()
    a = r.findall('assembly')
    print(sum(int(x.get('passed', 0)) for x in a), sum(int(x.get('failed', 0)) + int(x.get('errors', 0) or 0) for x in a))
except Exception:
    print(0, 1)
PY
)
  passed=$((passed + p)); failed=$((failed + f)); rm -f "$xml"
done
echo "$passed passed, $failed failed"
[ "$status" -eq 0 ] && [ "$failed" -eq 0 ]
