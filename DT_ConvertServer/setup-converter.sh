#!/usr/bin/env bash
# Prepares DT_ConvertServer beside its built exe in the layout DT_Setting's 一键设置 names: FFMPEG/
# (FFMPEG.exe, Mencoder.exe, mplayer.exe linked to Debian's ffmpeg, mencoder, mplayer), Mencoder/
# (savMakeCommanline.exe linked to the stand-in in stubs/), SiteRoot/ (the root folder to pick for
# 一键设置: Zenvanex.Website and Zenvanex.ServerSite linked to the site and the file server) and
# DT_ConvertServer.Config in the format DT_Setting writes.
# Settings: EXE_DIR (the exe's folder), MEDIA_DIR (the file server's folder, default
# stubs/FileServer), CONN_STR, DGV_URL, TIMER_SECONDS.
set -euo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
exe=${EXE_DIR:-$root/DT_ConvertServer/src/bin/Debug/net48}
media=${MEDIA_DIR:-$root/stubs/FileServer}
conn=${CONN_STR:-Data Source=127.0.0.1,1433;Initial Catalog=Zenvanex;User ID=sa;Password=Zenvanex!2026;Encrypt=false}
streams=$media/Medias/Uploads/streams/_definst_
mkdir -p "$exe"/{FFMPEG,Mencoder/TMP,SiteRoot} "$media"/{Uploads,Images,Dgv,Dgp} "$streams"/{3GP,MP4}
ln -sfn "$(command -v ffmpeg)" "$exe/FFMPEG/FFMPEG.exe"
ln -sfn "$(command -v mencoder)" "$exe/FFMPEG/Mencoder.exe"
ln -sfn "$(command -v mplayer)" "$exe/FFMPEG/mplayer.exe"
ln -sfn "$root/stubs/savMakeCommanline.sh" "$exe/Mencoder/savMakeCommanline.exe"
ln -sfn "$root/Zenvanex.Website/src" "$exe/SiteRoot/Zenvanex.Website"
ln -sfn "$media" "$exe/SiteRoot/Zenvanex.ServerSite"
cat > "$exe/DT_ConvertServer.Config" <<CONFIG
<?xml version="1.0" encoding="utf-8"?>
<appSettings>
  <add key="TimerInterval" value="${TIMER_SECONDS:-5}" />
  <add key="MaxThread" value="2" />
  <add key="IsDebug" value="0" />
  <add key="ConnStr" value="$conn" />
  <add key="VideoFilePath" value="$media/Uploads/" />
  <add key="ImageFilePath" value="$media/Images/" />
  <add key="ConvertProviderPath" value="$exe/FFMPEG/" />
  <add key="DgvConvertProviderPath" value="$exe/Mencoder/" />
  <add key="FlvPath" value="$streams/" />
  <add key="3gpPath" value="$streams/3GP/" />
  <add key="DgvPath" value="$media/Dgv/" />
  <add key="DgpPath" value="$media/Dgp/" />
  <add key="MP4Path" value="$streams/MP4/" />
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
echo "DT_ConvertServer set up in $exe (media folders under $media; root folder for 一键设置: $exe/SiteRoot)"
