#!/bin/bash
# Starts the example host (Solid Edge's part, on the Solid Edge stand-in) under Xvfb.
#   bash run.sh addin DRAWING | unregister | refresh DRAWING | properties DRAWING
# Run "bash test.sh" first: it builds deploy/.
cd "$(dirname "$0")"
export MONO_IOMAP=all
args=("$@")
[ -n "$2" ] && args[1]=$(realpath "$2")
cd deploy && exec xvfb-run -a mono Host.exe "${args[@]}"
