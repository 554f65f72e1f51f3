#!/bin/sh
# "cmd" beside the exes: runs the command-interpreter stand-in cmd.exe under Mono.
exec mono "$(dirname "$0")/cmd.exe" "$@"
