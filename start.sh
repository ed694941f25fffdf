#!/bin/bash
# Starts the program on this machine with the stand-ins of stubs/: builds it, fills the stand-in
# registry, starts the NDL Search stand-in on 127.0.0.1 and points the program's setting at it,
# then runs the program on $DISPLAY (under Xvfb when there is no display).
set -e
cd "$(dirname "$0")"
./setup.sh
dotnet build src -v q -nologo
dotnet build stubs/NdlSearch -v q -nologo
out="$PWD/src/bin/Debug/net48"

export LANG=ja_JP.UTF-8 LC_ALL=ja_JP.UTF-8 MONO_IOMAP=all
export MONO_REGISTRY_PATH="$out/registry"
export PATH="$PWD/stubs/bin:$PATH" XDG_OPEN_LOG="$out/xdg-open.log"
stubs/registry.sh

# NDLサーチの代替サーバーを 127.0.0.1 で起動し、プログラムの設定 NdlSearchUrl をそこに向ける
port=18930
mono stubs/NdlSearch/bin/Debug/net48/NdlSearch.exe $port > "$out/NdlSearch.log" 2>&1 &
ndl=$!
trap 'kill $ndl 2>/dev/null' EXIT
sed -i "s#<add key=\"NdlSearchUrl\" value=\"[^\"]*\"#<add key=\"NdlSearchUrl\" value=\"http://127.0.0.1:$port\"#" "$out/prjSchoolPRO7.exe.config"

cd "$out"
if [ -n "$DISPLAY" ]; then
    mono prjSchoolPRO7.exe
else
    xvfb-run -a -s "-screen 0 1280x1024x24" mono prjSchoolPRO7.exe
fi
