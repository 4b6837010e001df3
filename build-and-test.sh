#!/bin/bash
# Installs what the build and the tests need (Debian's Mono, Xvfb and a Windows-1252 locale), builds
# both parts with their stand-ins and runs every test under Mono on a virtual display.
set -e
cd "$(dirname "$0")"
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! locale -a | grep -qi '^en_US.windows1252$'; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y --no-install-recommends mono-complete xvfb xauth locales
  # Mono gives Encoding.Default as Windows-1252 only where the locale's code set is named WINDOWS-1252.
  zcat /usr/share/i18n/charmaps/CP1252.gz | sed 's/^<code_set_name> CP1252$/<code_set_name> WINDOWS-1252/' > /tmp/WINDOWS-1252
  localedef -f /tmp/WINDOWS-1252 -i en_US en_US.WINDOWS-1252
fi
dotnet build BelmeTec.slnx
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
export LANG=en_US.WINDOWS-1252 LC_ALL=en_US.WINDOWS-1252 MONO_IOMAP=all
xvfb-run -a mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  002_FileInspector/tests/bin/Debug/net48/FileInspector.Tests.dll \
  001_BelmeTec/tests/bin/Debug/net48/BelmeTec.Tests.dll -parallel none
