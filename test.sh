#!/usr/bin/env bash
# Builds every part of the suite (Lanvalor.sln) and runs all test projects under Mono (screens under Xvfb).
# Ends with one line "N passed, N failed"; exits non-zero when the build or a test fails.
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
# Mono takes the formatting culture (dates, numbers) from LANG, as Windows takes it from the regional settings: a UK machine.
export LANG=en_GB.UTF-8
if ! dotnet build Lanvalor.sln -nologo -v q -clp:ErrorsOnly; then
  echo "build failed"; echo "0 passed, 1 failed"; exit 1
fi
# Programs start their helpers (029, the FTA server) by file name, which needs the execute bit here.
chmod +x bin/*.exe tests/*/bin/Debug/net48/*.exe 2>/dev/null
if [ -x stubs/SqlServer/start-db.sh ]; then
  stubs/SqlServer/start-db.sh start || { echo "database start failed"; echo "0 passed, 1 failed"; exit 1; }
fi
# The programs extract helpers (the FTA server, its driver) and write work files under the temp folder (TMPDIR); other
# runs on this machine share /tmp, so the tests of this checkout get a temp folder of their own, as each Windows user
# has their own %TEMP%. It is kept: Mono's file dialog opens in the last folder it used, and a folder that is gone
# sends it to ~/Desktop, which it refuses when missing.
tmp="/tmp/lanvalor-tests-$(pwd | md5sum | cut -c1-12)"; mkdir -p "$tmp"
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
runner="$packages/xunit.runner.console/2.9.3/tools/net48"
passed=0; failed=0; status=0

# One runner process per test assembly (or per namespace): the tests run in the process's own domain (with the
# test assembly's .config as the runner's), as a program would; the results file is complete once written.
run() {
  local dll=$1; shift
  local dir xml pid waited=0
  dir=$(dirname "$dll"); xml=$(mktemp -u)
  cp "$runner"/xunit.console.exe "$runner"/xunit.runner.*.dll "$dir"/
  cp "$dll.config" "$dir/xunit.console.exe.config" 2>/dev/null || cp "$runner/xunit.console.exe.config" "$dir"/
  TMPDIR=$tmp setsid xvfb-run -a -s "-screen 0 1280x1024x24" mono "$dir/xunit.console.exe" "$dll" -noshadow -noappdomain -parallel none -xml "$xml" "$@" &
  pid=$!
  while kill -0 "$pid" 2>/dev/null && [ ! -s "$xml" ] && [ "$waited" -lt 1800 ]; do sleep 2; waited=$((waited + 2)); done
  for _ in $(seq 10); do kill -0 "$pid" 2>/dev/null || break; sleep 1; done
  kill -9 -- -"$pid" 2>/dev/null; wait "$pid" 2>/dev/null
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
  [ "$f" -eq 0 ] || status=1
  passed=$((passed + p)); failed=$((failed + f)); rm -f "$xml"
}

run tests/CSharpTests/bin/Debug/net48/CSharpTests.dll
# The VB parts keep their state in shared modules, as each program does: each part's tests run in a process of their own.
for ns in $(cd tests/VbTests && ls -d */ | tr -d / | grep -vx 'bin\|obj'); do
  run tests/VbTests/bin/Debug/net48/VbTests.dll -namespace "VbTests.$ns"
done
echo "$passed passed, $failed failed"
[ "$status" -eq 0 ] && [ "$failed" -eq 0 ]
