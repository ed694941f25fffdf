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
xvfb-run -a -s "-screen 0 1280x1024x24" dotnet test tests "$@"
