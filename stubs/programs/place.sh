#!/bin/sh
# Lays the stand-in programs of this folder into a run folder's Programmdaten ($1), where Easys looks for them.
set -e
s=$(dirname "$(readlink -f "$0")")
for f in bks.exe bks2txt.exe cdbxpcmd.exe cmd.exe convert.exe ds.exe easysdocx.exe explorer.exe scan.exe sndvol.exe tesseract.exe; do install -D "$s/$f" "$1/$f"; done
install -D "$s/tesseract.exe" "$1/tesseract/tesseract.exe"
install -D "$s/i_view64.exe" "$1/irfanview64/i_view64.exe"
install -D "$s/i_view64.exe" "$1/iview438g/i_view32.exe"
install -D "$s/gswin64.exe" "$1/gs/bin/gswin64.exe"
install -D "$s/ffmpeg.exe" "$1/m4anachmp3/bin/ffmpeg.exe"
