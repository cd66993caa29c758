#!/bin/bash
# The printer stand-in for Print, Print Preview and List > Print (run as root, Debian): CUPS with
# cups-pdf as the default printer "PDF". Each job becomes a PDF in $QP_PRINTDIR (/var/tmp/qp-print);
# poppler-utils' pdftotext reads it back. Safe to run again: cupsd is started only when it is not
# running, and the queue is set up again.
set -euo pipefail

PRINTDIR=${QP_PRINTDIR:-/var/tmp/qp-print}
export DEBIAN_FRONTEND=noninteractive

[ "$(id -u)" = 0 ] || { echo "run as root" >&2; exit 1; }

need=()
for p in cups cups-client printer-driver-cups-pdf poppler-utils; do
  dpkg -s "$p" >/dev/null 2>&1 || need+=("$p")
done
if [ ${#need[@]} -gt 0 ]; then
  apt-get update -qq
  apt-get install -y -qq --no-install-recommends "${need[@]}" >/dev/null
fi

# Every job lands in one folder, whoever prints it.
mkdir -p "$PRINTDIR" && chmod 1777 "$PRINTDIR"
sed -i -E -e "s#^\#?Out .*#Out $PRINTDIR#" -e "s#^\#?AnonDirName .*#AnonDirName $PRINTDIR#" /etc/cups/cups-pdf.conf

# No init system starts cupsd here; it forks into the background itself.
running() { lpstat -r 2>/dev/null | grep -qx "scheduler is running"; }
running || cupsd
for _ in $(seq 50); do running && break; sleep 0.2; done
running || { echo "cupsd does not answer" >&2; exit 1; }

lpadmin -p PDF -E -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -o printer-is-shared=no -o PageSize=Letter 2>/dev/null
lpadmin -d PDF
echo "print  default printer PDF (cups-pdf), each job a PDF in $PRINTDIR"
