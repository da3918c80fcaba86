#!/usr/bin/env bash
# Start script: lays out the stand-in Windows drive "/:" (the cmd and adb stand-ins, the folders
# that Directory.CreateDirectory can't make under Mono, and the "ADB\" link that Process.Start
# needs for the working folder "...\ADB\"), then runs the built FastPush.exe under Mono with its
# argument, under xvfb-run where there is no display.
#   stubs/run.sh                       settings window
#   stubs/run.sh Pull                  receive from the device
#   stubs/run.sh "<file>|<destination>"  send
# UserProfile (default $HOME), FASTPUSH_DEVICES (default $HOME/FastPushDevices: one folder a
# device) and FASTPUSH_RATE (bytes a second for push and pull, unset: no limit) may be set.
set -e
top=$(cd "$(dirname "$0")/.." && pwd)
export UserProfile=${UserProfile:-$HOME}
export FASTPUSH_DEVICES=${FASTPUSH_DEVICES:-$HOME/FastPushDevices}
export Windir='/:\Windows' MONO_IOMAP=all
adb='/:/ProgramData/ZENMEVEL/FastPush/ADB'
mkdir -p '/:/Windows/System32' "$adb" "$UserProfile/AppData/Local/ZENMEVEL/FastPush" "$FASTPUSH_DEVICES"
ln -sfn ADB "$adb\\"
cp "$top/stubs/Cmd/bin/Debug/net48/cmd.exe" '/:/Windows/System32/cmd.exe'
cp "$top/stubs/Adb/bin/Debug/net48/adb.exe" "$adb/adb.exe"
[ "$1" = "--layout" ] && exit 0
run=(mono "$top/src/bin/Debug/net48/FastPush.exe" "$@")
if [ -z "$DISPLAY" ]; then run=(xvfb-run -a "${run[@]}"); fi
exec "${run[@]}"
