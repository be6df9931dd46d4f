#!/bin/sh
# Stand-in for the default printer (a device): a CUPS queue from Debian's cups
# that writes every job it gets to one file, set as the default destination.
# Usage (as root): sh stubs/printer.sh [file for the jobs, /tmp/mdtp-printer.out by default]
set -e
grep -q '^FileDevice Yes' /etc/cups/cups-files.conf || echo 'FileDevice Yes' >> /etc/cups/cups-files.conf
pgrep -x cupsd >/dev/null || cupsd
until lpstat -r >/dev/null 2>&1; do sleep 1; done
lpadmin -p MDTP-Printer -E -v "file:${1:-/tmp/mdtp-printer.out}" -m drv:///sample.drv/generic.ppd
lpadmin -d MDTP-Printer
