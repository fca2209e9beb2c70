#!/bin/sh
# Stand-in for a printer: CUPS with a PDF printer "PDF" (cups-pdf), made the default; idempotent.
# Needs Debian packages cups and printer-driver-cups-pdf. PDFs land in ~/PDF of the printing user
# (/root/PDF for root; see "Out" in /etc/cups/cups-pdf.conf).
up() { lpstat -r 2>/dev/null | grep -qx "scheduler is running"; }
up || cupsd || exit 1
for i in $(seq 50); do up && break; sleep 0.1; done
lpstat -p PDF >/dev/null 2>&1 ||
    lpadmin -p PDF -E -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd || exit 1
lpadmin -d PDF
echo "printer PDF ready; PDFs land in ~/PDF of the printing user ($HOME/PDF here)"
