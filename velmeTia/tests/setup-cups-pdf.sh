#!/usr/bin/env bash
# Stands in for the store's receipt printer: starts CUPS (if it is not running) with a PDF
# printer, so System.Drawing.Printing under Mono prints to it; each job becomes a PDF in ~/PDF.
# The printer's name is the first argument, or RECEIPT_PRINTER, or ReceiptPDF.
set -euo pipefail
printer="${1:-${RECEIPT_PRINTER:-ReceiptPDF}}"
if ! command -v cupsd >/dev/null || [ ! -e /usr/lib/cups/backend/cups-pdf ] || ! command -v pdftotext >/dev/null; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq cups printer-driver-cups-pdf poppler-utils >/dev/null
fi
[[ "$(lpstat -r)" == *"is running"* ]] || cupsd
for _ in $(seq 30); do [[ "$(lpstat -r)" == *"is running"* ]] && break; sleep 1; done
lpstat -v "$printer" >/dev/null 2>&1 || lpadmin -p "$printer" -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_noopt.ppd -E 2>/dev/null
lpstat -v "$printer"
