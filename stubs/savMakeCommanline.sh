#!/bin/sh
# Stand-in for savMakeCommanline.exe, the proprietary Windows DGV encoder that DT_ConvertServer
# runs (MediaConvert.ConvertToDGV). It is not that encoder and does not write its format: it takes
# the same arguments (<tool folder> "<tmp folder> <W:H> <n> <n> "<flv>" "<dgv>") and writes the
# FLV, scaled to W:H, into the .dgv file with ffmpeg. setup-converter.sh links it as
# savMakeCommanline.exe in the converter folder.
in=$(printf %s "$6" | tr -d '"')
out=$(printf %s "$7" | tr -d '"')
exec ffmpeg -nostdin -loglevel error -y -i "$in" -s "$3" -f flv "$out"
