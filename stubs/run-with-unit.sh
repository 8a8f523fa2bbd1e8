#!/usr/bin/env bash
# Builds the listener and the caller ID unit's stand-in, then starts both in run/: the stand-in
# makes COM1 there and reads records from this terminal (or a pipe), and the listener opens COM1.
# Each start has a fresh HOME in run/home, so the listener starts on its default, COM1, with its
# network address pointed at this machine instead of its default, the broadcast address.
set -e
top=$(cd "$(dirname "$0")/.." && pwd)
dotnet build -nologo -v q "$top/src/NETlistener.vbproj" >/dev/null
dotnet build -nologo -v q "$top/stubs/CallerIdUnit.vbproj" >/dev/null
gcc -shared -fPIC -o "$top/stubs/bin/ptyioctl.so" "$top/stubs/ptyioctl.c" -ldl
mkdir -p "$top/run" && cd "$top/run"
rm -rf home COM1 && mkdir home
settings="home/.mono/registry/CurrentUser/software/vb and vba program settings/wclistenernet/settings"
mkdir -p "$settings" && echo '<values><value name="nethost" type="string">127.0.0.1</value></values>' >"$settings/values.xml"
(
    while [ ! -e COM1 ]; do sleep 0.2; done
    HOME="$PWD/home" FONTCONFIG_FILE="$top/fonts.conf" LD_PRELOAD="$top/stubs/bin/ptyioctl.so" MONO_IOMAP=all mono "$top/src/bin/Debug/net48/NETlistener.exe"
    kill $$
) &
exec mono "$top/stubs/bin/Debug/net48/CallerIdUnit.exe" COM1
