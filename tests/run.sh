#!/usr/bin/env bash
# Builds the program, its stand-ins and the tests, then runs the tests under Mono and Xvfb with
# MONO_IOMAP=all, in a network of their own with loopback alone (so the program's server listens
# on 127.0.0.1), with the HTTP stand-in answering Connect's network check through http_proxy.
set -e
cd "$(dirname "$0")/.."
dotnet build tests/ValvoDex.Tests.vbproj
RUNNER=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
cd tests/bin/Debug/net48
export HOME="$(mktemp -d)" MONO_IOMAP=all http_proxy=http://127.0.0.1:3128
unshare -n -p -f --mount-proc sh -c "ip link set lo up; mono Stubs.exe 3128 & PROXY=\$!; xvfb-run -a mono --debug $RUNNER ValvoDex.Tests.dll -noshadow -parallel none $*; STATUS=\$?; kill \$PROXY; exit \$STATUS" 2>&1 | tee "$HOME/tests.log"
STATUS=${PIPESTATUS[0]}
awk -F'[:,] *' '/Total: /{print $2 - $6 - $8 " passed, " $6 " failed, " $8 " skipped"}' "$HOME/tests.log"
exit $STATUS
