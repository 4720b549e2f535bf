#!/bin/sh
# Starts one program in its own working directory: ./start.sh cs-equip | cs-host | vb-equip | vb-host | calvonor
#   run/cnf      -> cnf (the programs read ..\cnf\...)
#   run/logmon2  -> the HSMS log monitor stand-in (..\logmon2\logmon2.exe)
#   run/<name>/  working directory: the build output linked in (stand-in programs beside the
#                exe), side.txt = the role as formMain reads it (0 host, 1 equipment)
#   /CyvaDor5    -> run, for the paths named from the drive root (\CyvaDor5\cnf\JobSche.txt,
#                \CyvaDor5\backup0)
# MONO_IOMAP=all maps the '\' paths. The programs open windows: use a display or xvfb-run.
# The engine start needs a registered trial (none on a new machine: the start is refused).
set -e
ROOT=$(cd "$(dirname "$0")" && pwd)
RUN=$ROOT/run
case "$1" in
cs-equip) BIN=$ROOT/005_PrinoRix/bin/Debug/net48 EXE=PrinoRix.exe SIDE=1 ;;
cs-host)  BIN=$ROOT/005_PrinoRix/bin/Debug/net48 EXE=PrinoRix.exe SIDE=0 ;;
calvonor) BIN=$ROOT/003_CalvoNor/bin/Debug/net48 EXE=CalvoNor.exe ;;
vb-equip) BIN=$ROOT/006_Eng5AppVbDemoPrinoRix/src/bin/Debug/net48 EXE=Eng5AppVbDemoPrinoRix.exe SIDE=1 ;;
vb-host)  BIN=$ROOT/006_Eng5AppVbDemoPrinoRix/src/bin/Debug/net48 EXE=Eng5AppVbDemoPrinoRix.exe SIDE=0
          mkdir -p "$RUN/vb-host"; ln -sfn .. "$RUN/vb-host/CyvaDor5" ;;  # reads CurrentDirectory\CyvaDor5\cnf\JobSche.txt
*) echo "usage: $0 cs-equip|cs-host|vb-equip|vb-host|calvonor" >&2; exit 2 ;;
esac
[ -f "$BIN/$EXE" ] || { echo "$BIN/$EXE not built" >&2; exit 1; }
DIR=$RUN/$1
mkdir -p "$DIR"
ln -sfn ../cnf "$RUN/cnf"
[ -d "$BIN/logmon2" ] && ln -sfn "$BIN/logmon2" "$RUN/logmon2"
for f in "$BIN"/*; do ln -sfn "$f" "$DIR/"; done
[ -n "$SIDE" ] && printf %s "$SIDE" > "$DIR/side.txt"
[ -e /CyvaDor5 ] || ln -s "$RUN" /CyvaDor5 2>/dev/null || echo "note: /CyvaDor5 -> $RUN not made (JobSche.txt, backup check)" >&2
cd "$DIR"
MONO_IOMAP=all MONO_THREADS_SUSPEND=preemptive exec mono "$EXE"
