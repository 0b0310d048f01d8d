#!/usr/bin/env bash
# ./run.sh test           install what is missing, build everything, start the stand-in servers, run all tests
# ./run.sh example        serve the library's example on http://127.0.0.1:8080/example.axd
# ./run.sh start [FILE]   start the add-in in the Outlook stand-in (mails and contacts from FILE) with the CRM stand-in
set -e
cd "$(dirname "$0")"
ROOT=$PWD
PIDS=""
trap 'kill $PIDS 2>/dev/null || true' EXIT
export MONO_IOMAP=all

setup() {
  local pkgs=""
  command -v mono >/dev/null || pkgs="mono-complete"
  command -v Xvfb >/dev/null || pkgs="$pkgs xvfb"
  if [ "$1" = fonts ] && ! fc-list 2>/dev/null | grep -qi wqy; then pkgs="$pkgs fonts-wqy-zenhei"; fi
  if [ -n "$pkgs" ]; then apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y $pkgs; fi
  grep -q "www.crm-host.example" /etc/hosts || echo "127.0.0.1 www.crm-host.example" >> /etc/hosts
  if [ -z "$DISPLAY" ]; then
    Xvfb :99 -screen 0 1024x768x24 2>/dev/null & PIDS="$PIDS $!"  # when :99 already runs, this one stops and that one serves
    sleep 1
    export DISPLAY=:99
  fi
  dotnet build Crm.slnx -nologo -v q
}

# serve VDIR FOLDER PORT: the ASP.NET host stand-in, until this script ends
serve() {
  (cd "$2" && exec mono "$ROOT/stubs/AspNetHost/bin/Debug/AspNetHost.exe" "$1" . "$3") & PIDS="$PIDS $!"
  for i in $(seq 60); do
    (exec 3<>/dev/tcp/127.0.0.1/$3) 2>/dev/null && return
    sleep 0.5
  done
  echo "the server on port $3 did not start" >&2
  exit 1
}

case "$1" in
  test)
    setup
    serve / 001_CrmIxlavelDataAccess/example 8080
    serve /crm_server stubs/crm_server 80
    dotnet test Crm.slnx --no-build -nologo
    ;;
  example)
    setup
    serve / 001_CrmIxlavelDataAccess/example 8080
    echo "Serving http://127.0.0.1:8080/example.axd (?do=code, ?do=upload&id=ID, ?do=show&id=ID&fs=1); Ctrl+C stops it."
    wait
    ;;
  start)
    setup fonts
    serve /crm_server stubs/crm_server 80
    mono 002_VALVOTO/src/bin/Debug/Outlook.exe "${@:2}"
    ;;
  *)
    sed -n '2,4p' "$0"
    exit 2
    ;;
esac
