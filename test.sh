#!/bin/bash
# Installs what is missing, builds the program and runs its tests under Xvfb with the stand-ins of
# stubs/ (Japanese locale, MONO_IOMAP=all, stand-in registry, xdg-open stand-in on the PATH).
set -e
cd "$(dirname "$0")"
./setup.sh
export LANG=ja_JP.UTF-8 LC_ALL=ja_JP.UTF-8 MONO_IOMAP=all DOTNET_CLI_UI_LANGUAGE=en
export MONO_REGISTRY_PATH="$PWD/tests/bin/registry"
export PATH="$PWD/stubs/bin:$PATH" XDG_OPEN_LOG="$PWD/tests/bin/xdg-open.log"
stubs/registry.sh
dotnet build tests -v q -nologo
# Mono の Application.StartupPath は起動した exe のフォルダなので、テストは出力先に置いた
# xunit のコンソールランナーで実行する（dotnet test のテストホストは SDK のフォルダにある）。
# AppDomain は使わない（Mono はテスト後の AppDomain の終了で止まることがある）
out=tests/bin/Debug/net48
set +e
for try in 1 2; do
    timeout 900 xvfb-run -a -s "-screen 0 1280x1024x24" mono "$out/xunit.console.exe" "$out/prjSchoolPRO7.Tests.dll" -parallel none -noappdomain "$@" | tee "$out/result.txt"
    rc=${PIPESTATUS[0]}
    # libgdiplus now and then aborts the runtime while it frees a font (seen: "double free" in
    # GdipDeleteFontFamily, then the crash reporter hangs); a run that ends without its summary is run once more
    grep -q "TEST EXECUTION SUMMARY" "$out/result.txt" && break
done
set -e
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/echo "$((\1-\2-\3-\4)) passed, $((\2+\3)) failed, \4 skipped"/p' "$out/result.txt" | sh
exit $rc
