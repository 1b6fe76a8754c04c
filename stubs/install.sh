#!/bin/bash
# Installs the AudioMuxer stand-ins for the current $HOME:
#   bash stubs/install.sh [built stand-in .exe, or the folder holding AudioMuxerStandIn.exe]   (default: stubs/bin)
# Copies the stand-in under every name the program runs, into the folders of glbAppDataPath ($HOME/.config/AudioMuxer),
# with the run bit (Mono starts a managed .exe of any name from the working folder, as it is, with mono), writes the
# placeholder data files the install check wants, the ImgBurn registry value of Mono's registry and, where / is
# writable, /avisynth.dll. The user-path tools (qaac, neroAacDec, ffdcaenc, SpecWeb, ImgBurn, cmd.exe) go to
# $HOME/.config/AudioMuxer/UserTools, the folder the settings dialogs can point at.
set -e
SRC="${1:-$(dirname "$0")/bin}"
[ -d "$SRC" ] && SRC="$SRC/AudioMuxerStandIn.exe"
[ -f "$SRC" ] || { echo "install.sh: stand-in $SRC not found (build it: dotnet build stubs/Stubs.vbproj -o stubs/bin)" >&2; exit 1; }
AD="$HOME/.config/AudioMuxer"

put() {
  local folder="$AD/$1"; shift
  mkdir -p "$folder"
  for name in "$@"; do
    rm -f "$folder/$name"
    cp "$SRC" "$folder/$name"
    chmod 755 "$folder/$name"
  done
}

# names as the code runs them (exact case); the extension-less ones are started through VB Shell or by a bare name
put Eac3to    eac3to.exe eac3to oggdec.exe spdifer.exe
put Encoding  HCenc_023.exe x264.exe 7z.exe 7z
put MediaInfo MediaInfo.exe MediaInfo
put Muxing    BatchMux.exe MuxMan.exe mkvmerge.exe mkvmerge mkvextract.exe mkvextract tsMuxeR.exe tsmuxer.exe
put SoX       sox.exe metaflac.exe metaflac
put UserTools qaac.exe Qaac neroAacDec.exe ffdcaenc.exe SpecWeb.exe ImgBurn.exe cmd.exe

echo "Placeholder for 7-Zip's 7z.dll: the 7z stand-in hands its work on to Debian's 7z (p7zip-full) and ffmpeg." > "$AD/Encoding/7z.dll"
echo "Placeholder for BlankVideo.rar: the 7z stand-in makes the blank video clip named on its command line with ffmpeg." > "$AD/Encoding/BlankVideo.rar"
printf '[SpecWeb]\r\nCurrent=1.5\r\n' > "$AD/UserTools/VersionInfo.ini"   # SpecWeb's version file, read when SpecWeb.exe is chosen
echo "Placeholder for MuxMan.Palette.txt: the MuxMan/BatchMux stand-in authors the DVD with dvdauthor's default palette." > "$AD/Muxing/MuxMan.Palette.txt"

# ImgBurn is found through HKEY_CURRENT_USER\Software\ImgBurn, value InstallDirectory
mkdir -p "$HOME/.mono/registry/CurrentUser/software/imgburn"
cat > "$HOME/.mono/registry/CurrentUser/software/imgburn/values.xml" <<EOF
<values>
<value name="InstallDirectory"
type="string">$AD/UserTools</value>
</values>
EOF

# the AviSynth check looks for /avisynth.dll (Environment.SpecialFolder.System is "" under Mono); needs root
if [ ! -e /avisynth.dll ] && [ -w / ]; then
  echo "Placeholder for AviSynth's avisynth.dll: AudioMuxer only checks that it is there." > /avisynth.dll
fi
exit 0
