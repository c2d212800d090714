#!/usr/bin/env bash
# Builds every project in All.slnx and runs every test assembly (*.Tests.dll) under Mono
# with the xunit console runner, in a virtual display; prints "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build All.slnx -nologo -v q -clp:ErrorsOnly || { echo "build failed"; exit 1; }
runner="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
mapfile -t dlls < <(find . -path '*/tests/*' -path '*/bin/*' -name '*.Tests.dll' -not -path '*/obj/*' | sort)
if [ ${#dlls[@]} -eq 0 ]; then echo "0 passed, 0 failed"; exit 0; fi
res=$(mktemp -d)
rc=0
for d in "${dlls[@]}"; do
  n=$(basename "$d" .dll)
  for try in 1 2; do
    # A second try only where the first gave no result at all (the run crashed or timed out).
    [ $try = 2 ] && echo "$n: no result (crashed or timed out), run again"
    ( cd "$(dirname "$d")" && export TMPDIR="$(mktemp -d)" && timeout 600 xvfb-run -a mono "$runner" "$(basename "$d")" -noshadow -nocolor -parallel none -xml "$res/$n.xml" ) && break
    [ -s "$res/$n.xml" ] && { rc=1; break; }
  done
  [ -s "$res/$n.xml" ] || { echo "$n: no result (crashed or timed out)"; touch "$res/$n.missing"; rc=1; }
done
python3 - "$res" <<'PY'
import glob, sys, xml.etree.ElementTree as ET
p = f = s = 0
for x in glob.glob(sys.argv[1] + '/*.xml'):
    for a in ET.parse(x).getroot().iter('assembly'):
        p += int(a.get('passed', 0)); f += int(a.get('failed', 0)) + int(a.get('errors', 0)); s += int(a.get('skipped', 0))
f += len(glob.glob(sys.argv[1] + '/*.missing'))
print(f"{p} passed, {f} failed" + (f", {s} skipped" if s else ""))
PY
exit $rc
