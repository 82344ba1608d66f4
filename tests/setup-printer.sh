#!/bin/sh
# Printer for the print tests: starts Debian's CUPS scheduler (cupsd) if it is not running and makes
# a cups-pdf queue "PDF" the default printer. cups-pdf writes each job as a PDF file into the folder
# of its "Out" line in /etc/cups/cups-pdf.conf (${HOME}/PDF of the user who prints).
# Needs: apt-get install cups printer-driver-cups-pdf (run as root).
set -e
pgrep -x cupsd >/dev/null || cupsd
i=0
until lpstat -r >/dev/null 2>&1; do
  i=$((i + 1)); [ $i -lt 50 ] || { echo "cupsd did not start" >&2; exit 1; }; sleep 0.2
done
lpadmin -p PDF -E -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
lpadmin -d PDF
