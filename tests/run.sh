#!/usr/bin/env bash
# Builds the program, the chat-server stand-in and the tests, then runs the tests under Mono and Xvfb.
set -u
cd "$(dirname "$0")/.."
dotnet build stubs/ChatServer/ChatServer.vbproj -v q -nologo || exit 1
dotnet build tests/ChatClient.Tests/ChatClient.Tests.vbproj -v q -nologo || exit 1
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
export MONO_IOMAP=all
out=$(mktemp)
xvfb-run -a mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  tests/ChatClient.Tests/bin/Debug/net48/ChatClient.Tests.dll -parallel none >"$out" 2>&1
rc=$?
cat "$out"
pkill -f "$PWD/tests/ChatClient.Tests/bin/Debug/net48/ChatServer.exe"
awk '/Total: /{gsub(",",""); for(i=1;i<=NF;i++){if($i=="Total:")t=$(i+1); if($i=="Failed:")f=$(i+1); if($i=="Errors:")e=$(i+1)}}
     END{if(t!="") print t-f-e " passed, " f+e " failed"}' "$out"
exit $rc
