#!/bin/bash
#//=====================================================================================
#// Stand-in for the printer device: CUPS with Debian's cups-pdf queue "PDF" as the
#// default printer (mFrmRptPrint prints to gstrPrinterNm, the default when it is blank).
#// Installs nothing: `apt-get install cups printer-driver-cups-pdf` comes first.
#// Starts cupsd when it is not running, adds the queue when missing, makes it the default.
#// Output: a job printed by root lands in /root/PDF (cups-pdf's "Out ${HOME}/PDF" of the
#// job's user); one of a user unknown to the system in /var/spool/cups-pdf/ANONYMOUS.
#//=====================================================================================
set -e

if ! lpstat -r 2>/dev/null | grep -q "scheduler is running"; then
    cupsd
    for i in $(seq 1 50); do
        lpstat -r 2>/dev/null | grep -q "scheduler is running" && break
        sleep 0.2
    done
fi

if ! lpstat -p PDF >/dev/null 2>&1; then
    lpadmin -p PDF -E -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd
fi
lpadmin -d PDF
cupsenable PDF
cupsaccept PDF
lpstat -d
