#!/usr/bin/env bash
# Installs what is missing (Debian 12, as root), builds, and runs the tests under Xvfb, with CUPS and
# its CUPS-PDF printer as the default printer (each job lands as a PDF in ~/PDF).
set -e
cd "$(dirname "$0")/.."
missing=""
for package in mono-devel libmono-system-windows-forms4.0-cil xvfb cups printer-driver-cups-pdf; do
    dpkg-query -W -f='${Status}' "$package" 2>/dev/null | grep -q "ok installed" || missing="$missing $package"
done
if [ -n "$missing" ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $missing
fi
lpstat -r 2>/dev/null | grep -q "is running" || cupsd
for i in $(seq 30); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 1; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd -E
lpoptions -d PDF >/dev/null
Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 &
xvfb=$!
trap 'kill $xvfb 2>/dev/null; wait $xvfb' EXIT
dotnet build tests
for i in $(seq 30); do [ -e /tmp/.X11-unix/X99 ] && break; sleep 1; done
DISPLAY=:99 mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net452/xunit.console.exe" tests/bin/Debug/net48/Windowsform2.Tests.dll
