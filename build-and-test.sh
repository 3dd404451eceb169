#!/bin/bash
# Builds the program, the stand-in library of stubs/ and the tests, then runs all tests under Mono
# and Xvfb, with the same stand-ins and Mono config as stubs/start.sh.
set -e
cd "$(dirname "$0")"
gcc -Wall -shared -fPIC -O2 -o stubs/libkernel32.so stubs/kernel32.c
dotnet build --disable-build-servers tests/HladajIdentifikator.Tests
source stubs/mono-env.sh
xvfb-run -a dotnet test --no-build tests/HladajIdentifikator.Tests
