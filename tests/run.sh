#!/usr/bin/env bash
# Builds the listener, the unit's stand-in and the tests, then runs the tests under Mono in a
# fresh folder that is also their HOME (for the saved settings) and their COM1's home, under Xvfb.
set -e -o pipefail
top=$(cd "$(dirname "$0")/.." && pwd)
dotnet build -nologo -v q -clp:ErrorsOnly "$top/tests/NETlistener.Tests.vbproj"
gcc -shared -fPIC -o "$top/stubs/bin/ptyioctl.so" "$top/stubs/ptyioctl.c" -ldl
runner=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
work=$(mktemp -d)
cd "$work"
status=0
# On a display of its own, with a window manager, as a user has, for minimising to the tray. In the
# runner's own domain, as the program runs: unloading a test domain aborts Mono's timer thread,
# which now and then hangs the exit.
xvfb-run -a -s "-screen 0 1024x768x24" bash -c 'icewm >/dev/null 2>&1 & sleep 2; exec "$@"' icewm \
    env HOME="$work" FONTCONFIG_FILE="$top/fonts.conf" LD_PRELOAD="$top/stubs/bin/ptyioctl.so" MONO_IOMAP=all \
    mono "$runner" "$top/tests/bin/Debug/net48/NETlistener.Tests.dll" -noappdomain "$@" | tee output.txt || status=$?
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' output.txt |
    while read -r total errors failed skipped; do
        echo "$((total - errors - failed - skipped)) passed, $((errors + failed)) failed, $skipped skipped"
    done
exit $status
