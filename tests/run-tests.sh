#!/bin/bash
# Builds everything and runs the VB xunit tests with xunit.console.exe under Mono inside xvfb-run, from
# the Programmdaten of a run folder laid out by start-easys.sh (Application.StartupPath is where the
# program expects its data). Each test class runs in a fresh run folder and process, as a fresh start
# of the program; arguments (e.g. -class Easy.Tests.DbTests) run just that in one process.
set -e
here=$(cd "$(dirname "$0")/.." && pwd)
export EASYS_RUN=${EASYS_TEST_RUN:-/tmp/easys-test-run} EASYS_BURNER_DIR=${EASYS_BURNER_DIR:-/tmp/easys-cd}
log=${EASYS_TEST_LOG:-/tmp/easys-tests.log}
flock /tmp/easybuild.lock dotnet build "$here/Easys.slnx" -v q -nologo | grep -E ' error |Build succeeded|Warn.*[1-9] Error' || true
flock /tmp/easybuild.lock dotnet build "$here/tests/Easy.Tests/Easy.Tests.vbproj" -v q -nologo | grep -qE '^\s+0 Error' || { echo "build failed"; exit 1; }
export MONO_IOMAP=all LANG=de_DE.UTF-8 LC_ALL=de_DE.UTF-8
[ -e /dev/snd ] || export ALSA_CONFIG_PATH="$here/stubs/sound/asound.conf"

lauf() {
    rm -rf "$EASYS_RUN"
    EASYS_LAYOUT_ONLY=1 "$here/start-easys.sh"
    pd=$EASYS_RUN/Programmdaten
    cp -an "$here/tests/Easy.Tests/bin/Debug/net48/." "$pd/"
    cp -a ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/. "$pd/"
    (cd "$pd" && xvfb-run -a -n $((100 + ${nr:-0})) -s "-screen 0 1280x1024x24" env LD_PRELOAD="$pd/libwinshim.so" PATH="$pd:$PATH" mono xunit.console.exe Easy.Tests.dll -noappdomain -parallel none "$@")
}

: > "$log"
if [ $# -gt 0 ]; then lauf "$@" | tee -a "$log"; exit "${PIPESTATUS[0]}"; fi
rc=0
for f in "$here"/tests/Easy.Tests/*Tests.vb; do
    # each class on its own display number: the previous class's Xvfb may still be going away
    nr=$(( ${nr:-0} + 1 ))
    lauf -class "Easy.Tests.$(basename "$f" .vb)" | tee -a "$log" || rc=1
done
exit $rc
