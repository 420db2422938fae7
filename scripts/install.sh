#!/usr/bin/env bash
# Installs from Debian's packages what the program, its stand-ins and the tests need: Mono's
# runtime with the class libraries that they load, libgdiplus for Windows Forms, and Xvfb.
set -euo pipefail
PKGS="mono-runtime mono-devel libmono-system-windows-forms4.0-cil libmono-system-data4.0-cil
      libmono-system-web-services4.0-cil libmono-system-runtime-serialization4.0-cil libgdiplus xvfb"
if ! dpkg -s $PKGS >/dev/null 2>&1; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y --no-install-recommends $PKGS
fi
