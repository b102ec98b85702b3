#!/bin/bash
# Starts CUPS and makes its PDF printer, named PDF, the default printer: printed pages land as PDF
# files under ~/PDF.
set -euo pipefail
pgrep -x cupsd >/dev/null || cupsd
for i in $(seq 1 50); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 0.2; done
lpadmin -p PDF -E -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null
lpadmin -d PDF
