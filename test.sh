#!/bin/sh
# Builds everything (the stand-ins of stubs/, the program, the tests) and runs the tests under Xvfb.
set -e
here=$(cd "$(dirname "$0")" && pwd)
make -C "$here/stubs"
export MONO_CONFIG="$here/stubs/build/mono.config"
export MONO_IOMAP=all
# Mono keeps the program's settings under $HOME/.mono: the tests start from empty settings in a
# HOME of their own, with the .NET SDK's and NuGet's folders left where they are.
export NUGET_PACKAGES="${NUGET_PACKAGES:-$HOME/.nuget/packages}" DOTNET_CLI_HOME="${DOTNET_CLI_HOME:-$HOME}"
export HOME="$(mktemp -d)"
export LD_LIBRARY_PATH="$here/stubs/build${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
export PATH="$here/stubs/control:$PATH"
# Mono's file dialog now and then hangs in a test (see README): a hung test is ended after
# 3 minutes, and a failed run is run once more.
run() { xvfb-run -a dotnet test "$here/tests/MetafileComposer.Tests.vbproj" -nologo --blame-hang-timeout 3m --blame-hang-dump-type none; }
run || { echo "test.sh: the run failed; running the tests once more"; run; }
