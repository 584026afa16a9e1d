#!/usr/bin/env bash
# Stand-in for the printer: the screen prints its error list (F6) on a printer, and Mono's
# System.Drawing.Printing wants an installed printer even for the on-screen preview (F5).
# Here the printer is Debian's cups with printer-driver-cups-pdf: a queue "PDF" that writes
# every job as a PDF file, made the default printer. Run as root. Safe to run again: a running
# cupsd and an existing queue are left as they are.
# Prints the folder where the PDFs of root's jobs land (cups-pdf.conf "Out", ${HOME}/PDF).
set -euo pipefail

wait_for() { # wait_for <what> <command...>: up to 10 s
  local what=$1; shift
  for _ in $(seq 1 100); do
    if "$@" >/dev/null 2>&1; then return 0; fi
    sleep 0.1
  done
  echo "printer.sh: timed out waiting for $what" >&2
  exit 1
}
scheduler_up() { lpstat -r | grep -q 'is running'; }
default_is_pdf() { lpstat -d | grep -q 'destination: PDF$'; }

if ! scheduler_up; then
  cupsd
  wait_for "cupsd" scheduler_up
fi
if ! lpstat -p PDF >/dev/null 2>&1; then
  lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null
fi
if ! default_is_pdf; then
  lpadmin -d PDF
fi
wait_for "default printer PDF" default_is_pdf

# cups-pdf writes to its "Out" folder, ${HOME} and ${USER} being those of the job's owner.
out=$(sed -n 's/^[[:space:]]*Out[[:space:]]\+//p' /etc/cups/cups-pdf.conf | tail -1)
out=${out:-'${HOME}/PDF'}
out=${out//'${HOME}'/$HOME}
out=${out//'${USER}'/$(id -un)}
echo "$out"
