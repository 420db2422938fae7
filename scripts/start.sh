#!/usr/bin/env bash
# Starts the program with its stand-ins, on the current display or under Xvfb where there is none.
source "$(dirname "$0")/common.sh"
mono src/bin/Debug/net48/CTHarness.exe
