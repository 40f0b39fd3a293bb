#!/usr/bin/env bash
# Builds every project, then runs all tests under Mono in a throwaway home and registry.
# Windows Forms needs a display: run it as `xvfb-run -a ./test.sh` where there is none.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build VBdocman.slnx -nologo -v q -clp:ErrorsOnly
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
export HOME="$(mktemp -d)" MONO_IOMAP=all
status=0
mono "$runner" Tests/bin/Debug/net48/Tests.dll -noshadow | tee "$HOME/xunit.log" || status=$?
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/echo "$((\1-\2-\3-\4)) passed, $((\2+\3)) failed, \4 skipped"/p' "$HOME/xunit.log" | sh
exit $status
