#!/usr/bin/env bash
# Installs what a fresh Debian machine lacks to build, run and test Zenvanex.
set -euo pipefail
pkgs="mono-devel mono-4.0-service libmono-sqlite4.0-cil mono-fastcgi-server4 nginx xvfb xauth ffmpeg mencoder mplayer"
pkgs="$pkgs libavcodec-extra"  # DT_ConvertServer: AMR-NB encoder for 3GP
pkgs="$pkgs fonts-wqy-microhei"  # DT_Setting: a CJK font for its Chinese labels
missing=""
for p in $pkgs; do dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"; done
if [ -n "$missing" ]; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y $missing
fi
