#!/usr/bin/env bash
# Builds every part of the solution and runs all tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build GarraRio.slnx -c Release -nologo -v q -clp:ErrorsOnly
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
runner="$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
status=0
# the tests write the program's registry values and settings: give them a home of their own
export HOME="$(mktemp -d)"
rm -f tests/bin/results.xml
timeout 1800 xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" tests/bin/Release/GarraRio.Tests.dll -parallel none -noshadow -xml tests/bin/results.xml || status=$?
assembly=$(grep -o '<assembly [^>]*>' tests/bin/results.xml)
count() { echo "$assembly" | grep -o " $1=\"[0-9]*\"" | grep -o '[0-9]*'; }
echo "tests: $(count passed) passed, $(( $(count failed) + $(count errors) )) failed, $(count skipped) skipped"
exit $status
