#!/bin/bash
# Installs what AudioMuxer needs on Debian: Mono with Windows Forms, a virtual display, and the tools the stand-ins hand on to.
set -e
apt-get update
DEBIAN_FRONTEND=noninteractive apt-get install -y mono-runtime mono-devel libmono-system-windows-forms4.0-cil libgdiplus \
  xvfb xauth sox libsox-fmt-all flac mediainfo mkvtoolnix vorbis-tools ffmpeg p7zip-full x264 dvdauthor genisoimage
