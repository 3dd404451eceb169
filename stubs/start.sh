#!/bin/bash
# Starts the built program (src/bin/Debug/net48) under Mono with the stand-ins, from its own folder.
# It builds nothing: the README's test command builds the program and the stand-in library.
source "$(dirname "$0")/mono-env.sh"
cd "$stubs_dir/../src/bin/Debug/net48" && exec mono HladajIdentifikator.exe "$@"
