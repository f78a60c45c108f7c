#!/bin/sh
# Stand-in for a Windows printer: Debian's CUPS with a PDF printer (cups-pdf) named PDF, the
# system's default printer. What is printed to it lands as a PDF file in ~/PDF. Installs what is
# missing (as root), starts the CUPS scheduler and adds the printer.
set -e
if [ ! -x /usr/sbin/cupsd ] || [ ! -e /usr/lib/cups/backend/cups-pdf ] || ! command -v lpadmin >/dev/null; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y cups cups-client printer-driver-cups-pdf
fi
running() { lpstat -r 2>/dev/null | grep -q "scheduler is running"; }
running || /usr/sbin/cupsd
n=0
until running; do n=$((n + 1)); [ $n -gt 50 ] && break; sleep 0.2; done
lpstat -v PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -E -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null
lpadmin -d PDF
echo "printer PDF ready, output in ~/PDF"
