#!/usr/bin/env bash
# Builds OT6103, lays the run kit (INI/ files and the stand-in database DB/ from stubs/) beside the built
# program without overwriting what a run has changed, creates the folders that the settings name, and starts
# the program under Mono. Arguments are passed on to the program (e.g. `./run.sh 1` for the unattended run).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build src/OT6103.vbproj -c Release -v q -nologo
app=src/bin/Release/net48
cp -rn stubs/INI stubs/DB "$app"/
mkdir -p $( (iconv -f SHIFT_JIS -t UTF-8 "$app/INI/OT6103_入荷CSV取込.xml" | grep -oP '<Xml(読込|正常|エラー)ファイル>\K[^,]+'
            iconv -f SHIFT_JIS -t UTF-8 "$app/INI/初期設定.xml" | grep -oP '<Xml(LOG|PDF|CSV_WRITE|CSV_READ)_PATH>\K[^<]+') | sort -u)
export MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then exec mono "$app/OT6103.exe" "$@"; else exec xvfb-run -a mono "$app/OT6103.exe" "$@"; fi
