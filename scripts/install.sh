#!/usr/bin/env bash
# Installs from Debian's packages what the program, its stand-ins and the tests need: Mono's
# runtime with the class libraries that they load, libgdiplus for Windows Forms, and Xvfb.
set -euo pipefail
PKGS="mono-runtime mono-devel libmono-system-windows-forms4.0-cil libmono-system-data4.0-cil
      libmono-system-web-services4.0-cil libmono-system-runtime-serialization4.0-cil libgdiplus xvfb"
if dpkg-query -W -f='${Status}\n' $PKGS 2>/dev/null | grep -vq "install ok installed" \
   || [ "$(dpkg-query -W -f='${Status}\n' $PKGS 2>/dev/null | wc -l)" -ne "$(echo $PKGS | wc -w)" ]; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y --no-install-recommends $PKGS
fi
