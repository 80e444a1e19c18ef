#!/bin/sh
# Builds everything and runs every test assembly with xunit's console runner under Mono.
# Forms need a display: xvfb-run -a sh tests/run.sh
set -e
cd "$(dirname "$0")/.."
dotnet build Setting.slnx -nologo -v q
# The tests write to the registry Mono keeps under $HOME: give them a home of their own.
export HOME="$(mktemp -d)" MONO_IOMAP=all
log="$HOME/tests.log"
run() { (cd "tests/$1/bin/Debug/net48" && shift && mono xunit.console.exe "$@" || echo "$1" >> "$HOME/failed") | tee -a "$log"; }
run Setting.Tests Setting.Tests.dll -noappdomain
# Site reads the test assembly's App.config, which xunit gives the domain it runs the tests in.
run App.Tests App.Tests.dll
# The plug-in names its Run value after the entry assembly, which xunit's own domains lack.
run SettingPlugin.Tests SettingPlugin.Tests.dll -noappdomain
awk '/Total:/ { gsub(",", ""); t += $3; f += $5 + $7 } END { print t - f " passed, " f " failed" }' "$log"
test ! -e "$HOME/failed"
