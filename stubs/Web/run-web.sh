#!/bin/bash
# run-web.sh: start script of the stand-ins for the manufacturer's web server and mail server
# (stubs/Web); not the real servers, nothing outside this machine is contacted.
# - Web server: python3's http.server on 127.0.0.1:WEB_PORT (default 8023) serves WEB_DIR (default
#   /tmp/garravio-web): the files of stubs/Web/www (NANOCHECK lot list and lot definitions, update
#   information; @BASE@ in them becomes the server's address) and the update made here:
#   software/uvvis7_update.zip holds GARRAVIO.exe.update (the program file given with --update,
#   default GARRAVIO's build) and the files of stubs/Web/update (info.txt; with --second also
#   makesecondupdate.txt, which makes GARRAVIO update a second time at its next start);
#   software/uvsoft7_version.txt holds its version (or the one given with --version).
# - Mail server: python3's smtpd DebuggingServer on 127.0.0.1:2525 (Python 3.11; GARRAVIO's
#   app.config names it) writes each mail it gets to WEB_DIR/mail.log.
# - Setting: writes GARRAVIO_DIR/ini/internet.ini (default 002_GARRAVIO/src/bin/Release/net48), the
#   file from which GARRAVIO takes its internet addresses at start (run GARRAVIO with MONO_IOMAP=all).
#
#   bash stubs/Web/run-web.sh [--update FILE] [--version X.Y.Z.W] [--second]
#
# Ctrl-C stops both servers.
set -e
ROOT=$(cd "$(dirname "$0")/../.." && pwd)
APP_DIR=${GARRAVIO_DIR:-$ROOT/002_GARRAVIO/src/bin/Release/net48}
WEB=${WEB_DIR:-/tmp/garravio-web}
PORT=${WEB_PORT:-8023}
BASE=http://127.0.0.1:$PORT
UPDATE=$APP_DIR/GARRAVIO.exe
VERSION=
SECOND=0
while [ $# -gt 0 ]; do
  case "$1" in
    --update) UPDATE=$2; shift 2 ;;
    --version) VERSION=$2; shift 2 ;;
    --second) SECOND=1; shift ;;
    *) echo "unknown argument $1" >&2; exit 1 ;;
  esac
done

rm -rf "$WEB/software" "$WEB/nanocheck"
mkdir -p "$WEB"
cp -r "$ROOT/stubs/Web/www/." "$WEB/"
sed -i "s|@BASE@|$BASE|g" "$WEB/nanocheck/nanocheck.xml"

if [ -f "$UPDATE" ]; then
  STAGE=$(mktemp -d)
  cp "$ROOT/stubs/Web/update/"* "$STAGE/"
  cp "$UPDATE" "$STAGE/GARRAVIO.exe.update"
  if [ $SECOND = 1 ]; then echo second update > "$STAGE/makesecondupdate.txt"; fi
  (cd "$STAGE" && python3 -m zipfile -c "$WEB/software/uvvis7_update.zip" *)
  rm -rf "$STAGE"
  if [ -z "$VERSION" ]; then VERSION=$(monodis --assembly "$UPDATE" | awk '/^Version:/ {print $2}'); fi
  printf '%s\r\n' "$VERSION" > "$WEB/software/uvsoft7_version.txt"
else
  echo "no update: $UPDATE not found (--update FILE)" >&2
fi

mkdir -p "$APP_DIR/ini"
cat > "$APP_DIR/ini/internet.ini" <<INI
; GARRAVIO's internet addresses: the stand-in web server of stubs/Web/run-web.sh
HttpPfadUpdate = $BASE/software/uvvis7_update.zip
HttpPfadUVVersion = $BASE/software/uvsoft7_version.txt
HttpPfadImportantInformation = $BASE/software/important_update_information_7.txt
HttpPfadNanoCheck = $BASE/nanocheck/nanocheck.xml
INI

PIDS=()
trap 'kill "${PIDS[@]}" 2>/dev/null || true' EXIT
trap 'exit 130' INT TERM
python3 -m http.server "$PORT" --bind 127.0.0.1 --directory "$WEB" >>"$WEB/http.log" 2>&1 &
PIDS+=($!)
python3 -u -W ignore -m smtpd -n -c DebuggingServer 127.0.0.1:2525 >>"$WEB/mail.log" 2>&1 &
PIDS+=($!)
echo "web server $BASE (folder $WEB, log $WEB/http.log), update version ${VERSION:-none};" \
  "mail server 127.0.0.1:2525 (mails in $WEB/mail.log); addresses in $APP_DIR/ini/internet.ini"
wait
