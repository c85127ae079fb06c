#!/bin/bash
# Starts Easys under Mono: ./start-easys.sh [Easys arguments]   or   ./start-easys.sh esupdate
# Builds when needed, lays out the run folder (default ./run, or $EASYS_RUN) as <root>/Programmdaten/
# with the program, its data (001_Easy/Programmdaten), the stand-in programs (stubs/programs),
# esupdate.exe (002_eSUpdate) and the Windows-DLL stand-in (stubs/native), starts Xvfb when there is
# no display, and runs the program with MONO_IOMAP=all and the de-DE culture.
set -e
here=$(cd "$(dirname "$0")" && pwd)
run=${EASYS_RUN:-$here/run}
pd=$run/Programmdaten
easy=$here/001_Easy/src/bin/Debug/net48
upd=$here/002_eSUpdate/src/bin/Debug/net48

stale() { [ ! -f "$1" ] || [ -n "$(find "$2" "$here/stubs" -name '*.vb' -not -path '*/obj/*' -newer "$1" | head -1)" ]; }
stale "$easy/Easy.exe" "$here/001_Easy/src" && flock /tmp/easybuild.lock dotnet build "$here/001_Easy/src/Easy.vbproj" -v q -nologo
stale "$upd/esupdate.exe" "$here/002_eSUpdate/src" && { flock /tmp/easybuild.lock dotnet build "$here/002_eSUpdate/src/eSUpdate.vbproj" -v q -nologo; }

mkdir -p "$pd/iview438g" "$pd/gs/bin"
cp -a "$easy/." "$pd/"
cp -a "$upd/esupdate.exe" "$upd/esupdate.exe.config" "$pd/"
chmod +x "$pd/esupdate.exe"  # Easy starts it with Shell("esupdate.exe"): Mono runs it only when executable
cp -an "$upd/"*.dll "$pd/"
[ -x "$here/stubs/programs/place.sh" ] && "$here/stubs/programs/place.sh" "$pd"
# data: copied once, so what the program changes (Easys.ini, progid.id, ...) is kept
cp -an "$here/001_Easy/Programmdaten/." "$pd/"
[ "$here/stubs/native/winshim.c" -nt "$pd/libwinshim.so" ] && gcc -shared -fPIC -o "$pd/libwinshim.so" "$here/stubs/native/winshim.c"

if ! locale -a 2>/dev/null | grep -qi '^de_DE\.utf-\?8$' && [ "$(id -u)" = 0 ]; then
    sed -i 's/^# *de_DE.UTF-8/de_DE.UTF-8/' /etc/locale.gen && locale-gen >/dev/null
fi
export MONO_IOMAP=all LANG=de_DE.UTF-8 LC_ALL=de_DE.UTF-8
[ -e /dev/snd ] || export ALSA_CONFIG_PATH="$here/stubs/sound/asound.conf"

# the CD/DVD drive (a device): the folder EASYS_BURNER_DIR, bound onto itself as a mount point (needs root),
# is the disc; libwinshim.so, preloaded into mono, reports it as a CD drive
if [ -n "$EASYS_BURNER_DIR" ]; then
    mkdir -p "$EASYS_BURNER_DIR"
    mountpoint -q "$EASYS_BURNER_DIR" || mount --bind "$EASYS_BURNER_DIR" "$EASYS_BURNER_DIR" || true
fi
[ -n "$EASYS_LAYOUT_ONLY" ] && exit 0

if [ -z "$DISPLAY" ]; then
    n=99; while [ -e /tmp/.X11-unix/X$n ] || [ -e /tmp/.X$n-lock ]; do n=$((n+1)); done
    Xvfb :$n -screen 0 1280x1024x24 >/dev/null 2>&1 &
    xvfb=$!
    trap 'kill $xvfb 2>/dev/null' EXIT
    export DISPLAY=:$n
    sleep 1
    # a window manager gives the windows keyboard focus (Debian openbox)
    command -v openbox >/dev/null && { openbox >/dev/null 2>&1 & }
fi

# the stand-in programs are found from any working folder, as Windows finds explorer.exe and cmd.exe on its PATH
export PATH="$pd:$PATH"
cd "$pd"
if [ "$1" = esupdate ]; then mono esupdate.exe; else LD_PRELOAD=$pd/libwinshim.so mono Easy.exe "$@"; fi
