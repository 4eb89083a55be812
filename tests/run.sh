#!/usr/bin/env bash
# Builds the plug-in, the stand-ins and the tests, then runs the tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/SymbolicaTests.vbproj -nologo -v q
runner="$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
# A fresh home per run: saved settings (user.config) and the host's folders start clean.
home="/tmp/symbolica-test-home-$$"
rm -rf "$home" && mkdir -p "$home"
HOME="$home" XDG_DATA_HOME="$home/.local/share" MONO_IOMAP=all xvfb-run -a mono "$runner" tests/bin/Debug/net48/SymbolicaTests.dll "$@"
