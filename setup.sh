#!/bin/bash
# Installs what the build, the program and the tests need on this machine when it is missing
# (Debian packages and a Japanese locale).
set -e
pkgs="mono-runtime mono-devel libmono-system-windows-forms4.0-cil libmono-system-data4.0-cil libmono-sqlite4.0-cil libsqlite3-0 xvfb xauth locales fonts-ipafont-gothic"
missing=""
for p in $pkgs; do
    dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"
done
if [ -n "$missing" ]; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y $missing
fi
if ! locale -a 2>/dev/null | grep -qi '^ja_JP.utf8$'; then
    localedef -i ja_JP -f UTF-8 ja_JP.UTF-8
fi
# The TRC import's file dialog opens in the desktop folder, which a desktop user has.
mkdir -p "$HOME/Desktop"
