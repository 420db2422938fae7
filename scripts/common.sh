# Sourced by test.sh and start.sh: installs, builds, gives a display (Xvfb where there is none)
# and starts the stand-ins; all that it started is stopped when the calling script ends.
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
bash scripts/install.sh
STARTED=()
stop_started() { for p in "${STARTED[@]}"; do kill "$p" 2>/dev/null || true; done; }
trap stop_started EXIT
if [ -z "${DISPLAY:-}" ]; then
  dfile=$(mktemp)
  Xvfb -displayfd 3 -screen 0 1024x768x24 3>"$dfile" 2>/dev/null & STARTED+=("$!")
  while [ ! -s "$dfile" ]; do sleep 0.2; done
  export DISPLAY=":$(cat "$dfile")"
fi
for project in src/CTHarness.vbproj stubs/SqlServer/SqlServer.vbproj stubs/ReportsService/ReportsService.vbproj \
               stubs/iexplore/iexplore.vbproj "$@"; do
  dotnet build -nologo -v q -clp:NoSummary "$project"
done
# start_stub PORT COMMAND...: starts a stand-in and waits until it listens on PORT.
start_stub() {
  local port=$1; shift
  "$@" & STARTED+=("$!")
  for _ in $(seq 150); do (exec 3<>"/dev/tcp/localhost/$port") 2>/dev/null && return; sleep 0.2; done
  echo "the stand-in '$*' did not listen on port $port"; exit 1
}
start_stub 1433 dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll
start_stub 8731 mono stubs/ReportsService/bin/Debug/net48/ReportsService.exe
install -D stubs/iexplore/bin/Debug/net48/iexplore.exe "/Program Files/Internet Explorer/iexplore.exe"
