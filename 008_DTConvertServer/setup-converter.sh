#!/usr/bin/env bash
# Prepares DT_ConvertServer beside its built exe: the converter folder (FFMPEG.exe, Mencoder.exe,
# mplayer.exe linked to Debian's ffmpeg, mencoder, mplayer; savMakeCommanline.exe to the stand-in
# in stubs/) and DT_ConvertServer.Config in the format DT_Setting writes.
# Settings: EXE_DIR (the exe's folder), MEDIA_DIR (the file server's upload folder, default
# stubs/FileServer/Uploads), CONN_STR, DGV_URL, TIMER_SECONDS.
set -euo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
exe=${EXE_DIR:-$root/008_DTConvertServer/src/bin/Debug/net48}
media=${MEDIA_DIR:-$root/stubs/FileServer/Uploads}
conn=${CONN_STR:-Data Source=127.0.0.1,1433;Initial Catalog=Zenvanex;User ID=sa;Password=Zenvanex!2026;Encrypt=false}
conv=$exe/Converter
mkdir -p "$conv/TMP" "$media"/{Images,Flv,3GP,MP4,Dgv,Dgp}
ln -sfn "$(command -v ffmpeg)" "$conv/FFMPEG.exe"
ln -sfn "$(command -v mencoder)" "$conv/Mencoder.exe"
ln -sfn "$(command -v mplayer)" "$conv/mplayer.exe"
ln -sfn "$root/stubs/savMakeCommanline.sh" "$conv/savMakeCommanline.exe"
cat > "$exe/DT_ConvertServer.Config" <<CONFIG
<?xml version="1.0" encoding="utf-8"?>
<appSettings>
  <add key="TimerInterval" value="${TIMER_SECONDS:-5}" />
  <add key="MaxThread" value="2" />
  <add key="IsDebug" value="0" />
  <add key="ConnStr" value="$conn" />
  <add key="VideoFilePath" value="$media/" />
  <add key="ImageFilePath" value="$media/Images/" />
  <add key="ConvertProviderPath" value="$conv/" />
  <add key="DgvConvertProviderPath" value="$conv/" />
  <add key="FlvPath" value="$media/Flv/" />
  <add key="3gpPath" value="$media/3GP/" />
  <add key="DgvPath" value="$media/Dgv/" />
  <add key="DgpPath" value="$media/Dgp/" />
  <add key="MP4Path" value="$media/MP4/" />
  <add key="DgvUrl" value="${DGV_URL:-http://127.0.0.1:8080/FileServer/Dgv/}" />
  <add key="IsTo3GP" value="1" />
  <add key="IsToDGV" value="1" />
  <add key="IsToMP4" value="1" />
  <add key="ImageCount" value="4" />
  <add key="FlvMeidaInfo" value="56,22050,500,15,320x240" />
  <add key="3gpMeidaInfo" value="12,8000,128000,10,176x144" />
  <add key="HD_FlvMeidaInfo" value="128,44100,960,25,640x480" />
  <add key="HD_3gpMeidaInfo" value="12,8000,256000,15,352x288" />
</appSettings>
CONFIG
echo "DT_ConvertServer set up in $exe (media folders under $media)"
