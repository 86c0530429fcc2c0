#!/bin/bash
# Builds the program and starts it against the stand-ins in stubs/ (README.md names them).
set -e
cd "$(dirname "$0")"
dotnet build src -v q -nologo
dotnet build stubs/VideoSite -v q -nologo
for s in testsrc smptebars; do
  [ -f stubs/videos/$s.flv ] || ffmpeg -v error -f lavfi -i $s=size=320x240:rate=25:duration=5 -f lavfi -i sine=duration=5 -shortest stubs/videos/$s.flv
done
out=src/bin/Debug/net48
cp stubs/ffmpeg.exe $out/
port=$(mktemp)
mono stubs/VideoSite/bin/Debug/net48/VideoSite.exe stubs/videos > "$port" &
trap "kill $!; rm -f $port" EXIT
while [ ! -s "$port" ]; do sleep 0.2; done
echo "Paste http://www.youtube.com/watch?v=testsrc (or v=smptebars) into the program."
export MONO_IOMAP=all http_proxy=http://127.0.0.1:$(cat "$port")/ PATH="$PWD/stubs:$PATH"
[ -n "$DISPLAY" ] || run="xvfb-run -a"
$run mono $out/YouTubeVideoDownloader.exe
