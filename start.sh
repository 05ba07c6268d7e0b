#!/usr/bin/env bash
# Builds and starts the chat-server stand-in on 127.0.0.1:6667 (as src/settings.ini says) and the client.
set -u
cd "$(dirname "$0")"
dotnet build stubs/ChatServer/ChatServer.vbproj -v q -nologo || exit 1
dotnet build src/App.vbproj -v q -nologo || exit 1
mono stubs/ChatServer/bin/Debug/net48/ChatServer.exe 6667 &
server=$!
trap 'kill $server' EXIT
MONO_IOMAP=all mono src/bin/Debug/net48/ChatClient.exe
