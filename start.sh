#!/bin/bash
# Builds and starts the gateway under Xvfb inside the loopback-only network namespace "gw", beside the
# licence service stand-in. A client reaches it with: ip netns exec gw ...
cd "$(dirname "$0")" || exit 1
dotnet build src/drabeLia.vbproj -nologo -v q || exit 1
dotnet build stubs/LicenseServer/LicenseServer.vbproj -nologo -v q || exit 1
books="${BOOKS:-$HOME/books}"
mkdir -p "$books"
[ -f "$books/sample.db" ] || sqlite3 "$books/sample.db" < stubs/BCE/AccountBook.sql
ip netns list | grep -qw gw || ip netns add gw
ip netns exec gw ip link set lo up
port="${LICENSE_PORT:-8088}"
ip netns exec gw mono stubs/LicenseServer/bin/Debug/net48/LicenseServer.exe "$port" &
echo "Sample book: server folder $books, database sample, user ADMIN, password ADMIN"
echo "Licence service stand-in: type 127.0.0.1:$port in the License tab's URL box"
export MONO_IOMAP=all
ip netns exec gw xvfb-run -a -f /tmp/gw.xauth -s "-screen 0 1280x900x24" sh -c 'echo "Gateway window on display $DISPLAY (XAUTHORITY=/tmp/gw.xauth)"; exec mono src/bin/Debug/net48/drabeLia.exe'
kill %1 2>/dev/null
