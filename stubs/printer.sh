# Sourced by build.sh (for the tests) and stubs/start.sh: the printer that the data report prints
# to, cupsd with the cups-pdf printer "PDF" as the default (without a printer Mono's print preview
# hangs). start_printer starts cupsd when it is not running yet, its pid then in CUPSD, and fails
# when cupsd or the PDF printer is missing; stop_printer lets the queue empty and stops that cupsd.
CUPSD=""
start_printer() {
    command -v cupsd >/dev/null || return 1
    if ! lpstat -r 2>/dev/null | grep -q "is running"; then
        cupsd -f & CUPSD=$!
        for _ in $(seq 50); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 0.2; done
    fi
    lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd || return 1
    lpstat -d 2>/dev/null | grep -q "destination: PDF" || lpadmin -d PDF
}
stop_printer() {
    [ -n "$CUPSD" ] || return 0
    for _ in $(seq 60); do [ -z "$(lpstat -o 2>/dev/null)" ] && break; sleep 1; done
    kill "$CUPSD" 2>/dev/null
}
