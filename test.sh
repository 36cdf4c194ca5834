#!/usr/bin/env bash
# Builds every project, starts what the tests need and runs the xunit tests under Mono.
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build Zenvanex.sln -nologo -v q -clp:ErrorsOnly || exit 1
# DTSetting's form tests need an X display: a private Xvfb when none is set
if [ -z "${DISPLAY:-}" ]; then
  Xvfb -displayfd 1 -nolisten tcp >/tmp/zenvanex-xvfb.$$ 2>/dev/null & xvfb_pid=$!
  for i in $(seq 100); do [ -s /tmp/zenvanex-xvfb.$$ ] && break; sleep 0.1; done
  export DISPLAY=:$(cat /tmp/zenvanex-xvfb.$$)
fi
runner=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472)
# The SQL Server stand-in (stubs/SqlServer) on 1433 with a fresh SQLite file, until the tests end.
sqldir=$(mktemp -d)
mono stubs/SqlServer/bin/SqlServer.exe 1433 --file="$sqldir/Zenvanex.sqlite" > "$sqldir/server.log" 2>&1 &
sqlpid=$!
for i in $(seq 150); do (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null && break; sleep 0.2; done
# The web site (nginx on 127.0.0.1:8080, with the SQL stand-in above) for the tests in tests/Site.
bash start-site.sh || echo "test.sh: the web site did not start" >&2
# One test class at a time: the site's services are shared objects, so parallel sign-ins can interfere.
mono "$runner/xunit.console.exe" tests/bin/Zenvanex.Tests.dll -noshadow -parallel none "$@" | tee "$sqldir/tests.log"
rc=${PIPESTATUS[0]}
bash start-site.sh stop
[ -n "${xvfb_pid:-}" ] && kill $xvfb_pid && rm -f /tmp/zenvanex-xvfb.$$
kill $sqlpid 2>/dev/null
# The plain closing line: N passed, N failed
awk '/Total: [0-9]+,/ { gsub(",", ""); t=$3; f=$7+$5; s=$9 } END { if (t != "") printf "tests: %d passed, %d failed, %d skipped\n", t-f-s, f, s }' "$sqldir/tests.log"
rm -rf "$sqldir"
exit $rc
