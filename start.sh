#!/usr/bin/env bash
# Starts myoop under Mono as on the German Windows it was written for: the Windows code page
# (LC_ALL=de_DE), backslash paths (MONO_IOMAP=all) and the settings folder that Form1 writes to,
# all below run/ in this folder.
set -e
cd "$(dirname "$0")"
dotnet build -nologo -v q 001_myoop/src/myoop.vbproj > /dev/null
mkdir -p "run/C:/Documents and Settings/All Users/Documents/mYoop"
cd run
export MONO_IOMAP=all LC_ALL=de_DE MYOOP_SERVER=${MYOOP_SERVER:-http://127.0.0.1:8080/}
mono ../001_myoop/src/bin/Debug/net48/myoop.exe
