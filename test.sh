#!/bin/sh
# Builds everything (the stand-ins of stubs/, the program, the tests) and runs the tests under Xvfb.
set -e
here=$(cd "$(dirname "$0")" && pwd)
make -C "$here/stubs"
export MONO_CONFIG="$here/stubs/build/mono.config"
export MONO_IOMAP=all
export LD_LIBRARY_PATH="$here/stubs/build${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
xvfb-run -a dotnet test "$here/tests/MetafileComposer.Tests.vbproj" -nologo
