#!/bin/sh
# Stand-in for the printer (a device): installs CUPS with a cups-pdf queue "PDF" as the default
# printer, so print preview works under Mono and printing writes a PDF (to ~/PDF). Run as root.
set -e
export DEBIAN_FRONTEND=noninteractive
if ! command -v lpadmin >/dev/null || [ ! -x /usr/lib/cups/backend/cups-pdf ]; then
  apt-get install -y -q --no-install-recommends cups cups-client cups-bsd printer-driver-cups-pdf >/dev/null
fi
pgrep -x cupsd >/dev/null || /usr/sbin/cupsd
for i in 1 2 3 4 5 6 7 8 9 10; do lpstat -r >/dev/null 2>&1 && break; sleep 1; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -E -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null
lpadmin -d PDF
