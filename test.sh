#!/bin/bash
# Builds everything and runs all tests under Mono, inside a loopback-only network namespace, under Xvfb.
cd "$(dirname "$0")" || exit 1
dotnet build tests/Gateway.Tests.vbproj -nologo -v q || exit 1
dotnet build stubs/LicenseServer/LicenseServer.vbproj -nologo -v q || exit 1
# The runner is the test process: it takes the gateway's App.config (the licence service's client endpoint).
mkdir -p tests/bin/runner
cp "$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')"/xunit.runner.console/2.9.3/tools/net48/* tests/bin/runner/
cp src/App.config tests/bin/runner/xunit.console.exe.config
runner=tests/bin/runner/xunit.console.exe
export MONO_IOMAP=all
mkdir -p "/elvaDor Data"
# The config file lives at the root: each run mounts its own empty copy of that folder over it.
rm -f tests/bin/results.xml
unshare -n -m sh -c "mount -t tmpfs tmpfs '/elvaDor Data'; ip link set lo up; xvfb-run -a -s '-screen 0 1280x900x24' mono '$runner' tests/bin/Debug/net48/Gateway.Tests.dll -parallel none -noappdomain -xml tests/bin/results.xml" | tee tests/bin/results.txt
total=$(grep -o 'total="[0-9]*"' tests/bin/results.xml | head -1 | grep -o '[0-9]*')
failed=$(grep -o 'failed="[0-9]*"' tests/bin/results.xml | head -1 | grep -o '[0-9]*')
errors=$(grep -o 'errors="[0-9]*"' tests/bin/results.xml | head -1 | grep -o '[0-9]*')
skipped=$(grep -o 'skipped="[0-9]*"' tests/bin/results.xml | head -1 | grep -o '[0-9]*')
total=${total:-0}; failed=$(( ${failed:-1} + ${errors:-0} ))
echo "$(( total - failed - ${skipped:-0} )) passed, $failed failed"
[ "$failed" -eq 0 ] && [ "$total" -gt 0 ]
