#!/usr/bin/env bash
# Builds the listener, the unit's stand-in and the tests, then runs the tests under Mono in a
# fresh folder that is also their HOME (for the saved settings) and their COM1's home. Without a
# display it runs them under Xvfb.
set -e
top=$(cd "$(dirname "$0")/.." && pwd)
dotnet build -nologo -v q -clp:ErrorsOnly "$top/tests/NETlistener.Tests.vbproj"
gcc -shared -fPIC -o "$top/stubs/bin/ptyioctl.so" "$top/stubs/ptyioctl.c" -ldl
runner=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
work=$(mktemp -d)
cd "$work"
run=(env HOME="$work" LD_PRELOAD="$top/stubs/bin/ptyioctl.so" MONO_IOMAP=all mono "$runner" "$top/tests/bin/Debug/net48/NETlistener.Tests.dll" "$@")
if [ -z "$DISPLAY" ]; then run=(xvfb-run -a "${run[@]}"); fi
"${run[@]}"
