#!/usr/bin/env bash
# Builds every part of the suite and runs all tests under Mono (in a virtual X display when no
# display is set). Ends with one line "N passed, N failed" and exits non-zero on any failure.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
[ -e /dev/snd ] || export ALSA_CONFIG_PATH=$PWD/alsa-null.conf
db/start-mariadb.sh  # the database "sensors" that the tests read
dotnet build CalibrationSuite.sln -nologo -v q -clp:ErrorsOnly
runner=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
mapfile -t assemblies < <(ls tests/*/bin/Debug/*.Tests.dll)
results=$(mktemp -d)
run=(mono "$runner" "${assemblies[@]}" -noappdomain -parallel none -xml "$results/results.xml")
if [ -z "${DISPLAY:-}" ]; then run=(xvfb-run -a "${run[@]}"); fi
status=0
"${run[@]}" || status=$?
awk -F'"' '/<assembly /{for(i=1;i<NF;i++){if($i~/ passed=$/)p+=$(i+1);if($i~/ failed=$/)f+=$(i+1)}} END{print p+0 " passed, " f+0 " failed"}' "$results/results.xml" 2>/dev/null || echo "0 passed, 1 failed"
exit $status
