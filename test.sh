#!/usr/bin/env bash
# Builds the program, the mail client's stand-in and the tests, then runs the tests under Xvfb
# with Mono's registry in tests/bin/Debug/net48/run.
set -e
cd "$(dirname "$0")"
dotnet build tests -nologo -v q
run=$PWD/tests/bin/Debug/net48/run
rm -rf "$run" && mkdir -p "$run"
export USERPROFILE=$run MONO_REGISTRY_PATH=$run/registry
runner=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
cd "$run"
xvfb-run -a mono "$runner" ../ProfileConfigurator.Tests.dll -parallel none | tee xunit.txt
status=${PIPESTATUS[0]}
awk -F'[:,] *' '/Total:/ { print $2 - $4 - $6 - $8 " passed, " $4 + $6 " failed, " $8 " skipped" }' xunit.txt
exit "$status"
