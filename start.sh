#!/usr/bin/env bash
# Starts the transfer server stand-in (stubs/TransferServer) on 127.0.0.1, then myoop pointed at
# it, under Mono as on the German Windows it was written for: the Windows code page
# (LC_ALL=de_DE), backslash paths (MONO_IOMAP=all) and the settings folder that Form1 writes to,
# all below run/ in this folder. The stand-in stops when myoop ends.
set -e
cd "$(dirname "$0")"
port=${MYOOP_PORT:-8080}
dotnet build -nologo -v q 001_myoop/src/myoop.vbproj > /dev/null
dotnet build -nologo -v q stubs/TransferServer/TransferServer.vbproj > /dev/null
mkdir -p "run/C:/Documents and Settings/All Users/Documents/mYoop"
cd run
export MONO_IOMAP=all LC_ALL=de_DE MYOOP_SERVER=http://127.0.0.1:$port/
# The stand-ins of Windows Explorer ("Ordner öffnen") and of the web browser (Hilfe menu).
export PATH="$PWD/../stubs:$PATH"
mono ../stubs/TransferServer/bin/Debug/net48/TransferServer.exe "$port" &
trap 'kill $!' EXIT
mono ../001_myoop/src/bin/Debug/net48/myoop.exe
