#!/usr/bin/env bash
# Starts Cynodex on this machine with every outside service stood in for locally:
#   update web site  stubs/update_server.py on 127.0.0.1:<free port>, offering the files
#                    in $UPDATE_DIR (default bin/), also the HTTP proxy for the program
#   mail server      Python's smtpd DebuggingServer on 127.0.0.1:25 (prints each mail)
#   printer          cupsd with the cups-pdf printer "PDF" (a PDF file per job)
#   web browser      stubs/xdg-open (logs each URL it is asked to open)
# points PingHost, UpdatePage and SMTPHost in bin/Cynodex.exe.config at 127.0.0.1, runs
# the program on $DISPLAY (or under xvfb-run when there is none) and, when it and any
# updater / restarted program it started have ended, stops what this script started.
# Logs (update.log, mail.log, opened-urls.txt) go to $STUB_LOGS (default bin/stub-logs), and
# "display" there names the screen: env $(cat bin/stub-logs/display) xwd -root | convert xwd:- shot.png
set -uo pipefail
STUBS="$(cd "$(dirname "$0")" && pwd)"
MAIN="$(dirname "$STUBS")"
BIN="$MAIN/bin"
LOGS="${STUB_LOGS:-$BIN/stub-logs}"
UPDATE_DIR="${UPDATE_DIR:-$BIN}"
say() { echo "start.sh: $*" >&2; }
source "$STUBS/printer.sh"

# Build when the program or a stand-in library is missing.
if [ ! -f "$BIN/Cynodex.exe" ] || [ ! -f "$BIN/libUser32.so" ] || [ ! -f "$BIN/libkernel32.so" ]; then
    "$MAIN/build.sh" || { say "build failed"; exit 1; }
fi
mkdir -p "$LOGS"

STARTED=()          # pids of the stand-ins this script started
SID_FILE="$LOGS/program.sid"
rm -f "$SID_FILE"
cleanup() {
    trap - EXIT INT TERM
    if [ -s "$SID_FILE" ] && kill -0 "$(cat "$SID_FILE")" 2>/dev/null; then
        kill -TERM -- "-$(cat "$SID_FILE")" 2>/dev/null     # the program's own session
    fi
    for pid in "${STARTED[@]}"; do kill "$pid" 2>/dev/null; done
    stop_printer
    wait 2>/dev/null
}
trap cleanup EXIT
trap 'exit 130' INT TERM

# Python with the smtpd module (Debian's 3.11 first); both stand-ins use it.
PY=""
for p in /usr/bin/python3 python3 python3.11; do
    if command -v "$p" >/dev/null && "$p" -W ignore -c 'import smtpd' 2>/dev/null; then PY="$p"; break; fi
done
[ -n "$PY" ] || { say "no python3 with the smtpd module (3.11 or older)"; exit 1; }

# 1. Update web site on a free port (the server picks it and prints it first).
rm -f "$LOGS/update.log"      # a stale one would name an old port
version() { monodis --assembly "$1" 2>/dev/null | sed -n 's/^Version: *//p'; }
"$PY" -u "$STUBS/update_server.py" 0 "$UPDATE_DIR" \
    "$(version "$UPDATE_DIR/Cynodex.exe")" "$(version "$UPDATE_DIR/SoftwareUpdater.exe")" \
    > "$LOGS/update.log" 2>&1 &
STARTED+=($!)
PORT=""
for _ in $(seq 50); do
    PORT="$(sed -n 's|^serving on http://127.0.0.1:\([0-9]*\)/$|\1|p' "$LOGS/update.log" 2>/dev/null)"
    [ -n "$PORT" ] && break
    kill -0 "${STARTED[-1]}" 2>/dev/null || break
    sleep 0.2
done
[ -n "$PORT" ] || { say "update server did not start:"; cat "$LOGS/update.log" >&2; exit 1; }
say "update site   http://127.0.0.1:$PORT/bin/versional.php (log $LOGS/update.log)"

# 2. Mail server on 127.0.0.1:25, unless one already answers there.
if (exec 3<>/dev/tcp/127.0.0.1/25) 2>/dev/null; then
    say "mail          something already listens on 127.0.0.1:25; using it"
else
    "$PY" -u -W ignore -m smtpd -n -c DebuggingServer 127.0.0.1:25 > "$LOGS/mail.log" 2>&1 &
    STARTED+=($!)
    say "mail          127.0.0.1:25, each mail printed to $LOGS/mail.log"
fi

# 3. Printer: cupsd and the cups-pdf queue "PDF" as the default.
if start_printer; then
    # cups-pdf writes to the PDF folder in the printing user's home from the password file
    say "printer       PDF (cups-pdf), files in $(getent passwd "$(id -un)" | cut -d: -f6)/PDF (not \$HOME)"
else
    say "printer       missing: install cups printer-driver-cups-pdf (print preview hangs without a printer)"
fi

# 4. The program's settings: this machine instead of the outside hosts (idempotent).
"$PY" - "$BIN/Cynodex.exe.config" "$PORT" <<'EOF'
import re, sys
path, port = sys.argv[1], sys.argv[2]
values = {"PingHost": "127.0.0.1", "SMTPHost": "127.0.0.1",
          "UpdatePage": "http://127.0.0.1:%s/bin/versional.php?atom=" % port}
text = open(path, encoding="utf-8").read()
for name, value in values.items():
    text, n = re.subn(r'(<setting name="%s"[^>]*>\s*<value>)[^<]*(</value>)' % name,
                      lambda m: m.group(1) + value + m.group(2), text)
    if n == 0:
        sys.exit("setting %s not found in %s" % (name, path))
open(path, "w", encoding="utf-8").write(text)
EOF
[ $? -eq 0 ] || exit 1

# 5. Run it: its own session, waiting also for the updater and the program it restarts.
export LANG=en_GB.UTF-8 MONO_IOMAP=all PATH="$STUBS:$PATH"
export XDG_OPEN_LOG="$LOGS/opened-urls.txt" http_proxy="http://127.0.0.1:$PORT"
export CYNODEX_EXE="$BIN/Cynodex.exe" SID_FILE
RUNNER='echo $$ > "$SID_FILE"; echo "DISPLAY=$DISPLAY XAUTHORITY=${XAUTHORITY:-}" > "$(dirname "$SID_FILE")/display"
cd "$(dirname "$CYNODEX_EXE")" && mono "$CYNODEX_EXE"; rc=$?
while pgrep -s $$ "^mono" >/dev/null; do sleep 1; done
exit $rc'
say "browser       stubs/xdg-open, URLs logged to $XDG_OPEN_LOG"
if [ -n "${DISPLAY:-}" ]; then
    setsid -w bash -c "$RUNNER" &
else
    xvfb-run -a -s "-screen 0 1280x1024x24 -noreset" setsid -w bash -c "$RUNNER" &
fi
wait $!         # (in the background, so that Ctrl-C reaches the trap at once)
