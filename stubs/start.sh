#!/usr/bin/env bash
# Starts the auction site stand-in on 127.0.0.1:${PORT:-8118} and the program against it, with the
# stand-in's first account in cookie1.txt beside the program. Needs a display (or xvfb-run -a).
set -e
cd "$(dirname "$0")/.."
dotnet build src/part.vbproj -v q -nologo && dotnet build stubs/Site/Site.vbproj -v q -nologo
port=${PORT:-8118}
mono stubs/Site/bin/Debug/net48/SiteStandIn.exe "$port" &
trap "kill $!" EXIT
cp stubs/Site/cookie1.txt src/bin/Debug/net48/
cd src/bin/Debug/net48
MONO_IOMAP=all TZ=Asia/Shanghai http_proxy=http://127.0.0.1:$port mono 京东夺宝岛抢拍工具.exe
