#!/usr/bin/env bash
# Builds every project, starts what the tests need and runs the xunit tests under Mono.
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build Zenvanex.sln -nologo -v q -clp:ErrorsOnly || exit 1
runner=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472)
mono "$runner/xunit.console.exe" tests/bin/Zenvanex.Tests.dll -noshadow "$@" | tee /tmp/zenvanex-tests.log
rc=${PIPESTATUS[0]}
# The plain closing line: N passed, N failed
awk '/Total: [0-9]+,/ { gsub(",", ""); t=$3; f=$7+$5; s=$9 } END { if (t != "") printf "tests: %d passed, %d failed, %d skipped\n", t-f-s, f, s }' /tmp/zenvanex-tests.log
exit $rc
