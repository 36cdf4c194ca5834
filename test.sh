#!/usr/bin/env bash
# Builds every project, starts what the tests need and runs the xunit tests under Mono.
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build Zenvanex.sln -nologo -v q -clp:ErrorsOnly || exit 1
# The web site (nginx on 127.0.0.1:8080) for the tests in tests/Site.
bash start-site.sh || echo "test.sh: the web site did not start" >&2
runner=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472)
mono "$runner/xunit.console.exe" tests/bin/Zenvanex.Tests.dll -noshadow "$@" | tee /tmp/zenvanex-tests.log
rc=${PIPESTATUS[0]}
bash start-site.sh stop
# The plain closing line: N passed, N failed
awk '/Total: [0-9]+,/ { gsub(",", ""); t=$3; f=$7+$5; s=$9 } END { if (t != "") printf "tests: %d passed, %d failed, %d skipped\n", t-f-s, f, s }' /tmp/zenvanex-tests.log
exit $rc
