#!/bin/bash
# Builds both programs through their test projects and runs every test under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
status=0
# UpdateManager's job tests talk to the local servers, QuestionPro's print test to the printer
# stand-in (CUPS on 631): start them when one does not answer.
for port in 443 21 587 631; do
  (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null || { bash servers/start-servers.sh; break; }
done
for proj in */*.Tests.vbproj; do
  dotnet build -nologo -v q "$proj"
  dll=$(dirname "$proj")/bin/Debug/net48/$(basename "$proj" .vbproj).dll
  MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" "$dll" || status=1
done
exit $status
