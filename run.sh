#!/bin/sh
# Starts MetafileComposer under Mono with the stand-ins of stubs/ mapped (see README.md).
# Build first: make -C stubs && dotnet build src
here=$(cd "$(dirname "$0")" && pwd)
export MONO_CONFIG="$here/stubs/build/mono.config"
export MONO_IOMAP=all
export PATH="$here/stubs/control:$PATH"
exec mono "$here/src/bin/Debug/net48/MetafileComposer.exe" "$@"
