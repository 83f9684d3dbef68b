#!/usr/bin/env bash
# Builds the program and its tests and runs the tests under Mono on a virtual display, installing
# Mono, its Windows Forms and Xvfb from Debian's packages where they are missing.
set -eu
cd "$(dirname "$0")/.."
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || [ ! -e /usr/lib/mono/4.5/System.Windows.Forms.dll ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-devel libmono-system-windows-forms4.0-cil xvfb
fi
dotnet build tests
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
xvfb-run -a mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  tests/bin/Debug/net48/PDEasyTools.Tests.dll -noshadow -parallel none
