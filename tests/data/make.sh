#!/usr/bin/env bash
# Makes the test movie files with ffmpeg and AtomicParsley (Debian ffmpeg, atomicparsley).
set -e
cd "$(dirname "$0")"
t=$(mktemp -d)
ffmpeg -loglevel error -y -f lavfi -i color=c=red:s=40x60 -frames:v 1 "$t/cover.jpg"
printf ';FFMETADATA1\n' > "$t/ch.ffmeta"
for c in "0 4000 Opening" "4000 7500 Middle" "7500 10000 Ending"; do
  set -- $c
  printf '[CHAPTER]\nTIMEBASE=1/1000\nSTART=%s\nEND=%s\ntitle=%s\n' "$1" "$2" "$3" >> "$t/ch.ffmeta"
done
ffmpeg -loglevel error -y -f lavfi -i color=c=blue:s=64x48:d=10:r=5 -i "$t/ch.ffmeta" -map 0 \
  -map_metadata 1 -map_chapters 1 -c:v libx264 -preset ultrafast -crf 51 "$t/base.mp4"
movi='<?xml version="1.0" encoding="UTF-8"?><plist version="1.0"><dict><key>cast</key><array><dict><key>name</key><string>Ann Actor</string></dict><dict><key>name</key><string>Bob Player</string></dict></array><key>directors</key><array><dict><key>name</key><string>Dee Rector</string></dict></array></dict></plist>'
AtomicParsley "$t/base.mp4" -o MOVIE.M4V --title "Test Movie" --artist "Ann Actor" --year 2001 --genre Drama \
  --description "A short one." --longdesc "A longer description." --stik Movie --hdvideo true --cnID 12345 \
  --contentRating R --artwork "$t/cover.jpg" --rDNSatom "$movi" name=iTunMOVI domain=com.apple.iTunes >/dev/null
for e in 2 9 10; do
  AtomicParsley "$t/base.mp4" -o "EPISODE$e.M4V" --title "Episode $e" --year 2005 --genre Comedy --stik "TV Show" \
    --TVShowName "Test Show" --TVSeasonNum 1 --TVEpisodeNum $e --TVEpisode "S1E$e" --TVNetwork TestNet \
    --contentRating TV-PG --description "Episode $e." >/dev/null
done
AtomicParsley "$t/base.mp4" -o REC.M4V --title "[REC]" >/dev/null
cp "$t/base.mp4" NOTAGS.MP4
echo "This is no movie." > NOTMOVIE.MP4
rm -rf "$t"
