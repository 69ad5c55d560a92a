#!/bin/bash
# Sets up the machine: installs the Debian packages the project needs (apt-get update first, only
# when one is missing) and makes CUPS-PDF the default printer (cupsd started if it isn't running),
# so that tickets printed through PrintDocument land as PDF files in ~/PDF. fonts-ipafont-gothic gives
# the tickets' Japanese text (font "ＭＳ Ｐゴシック", which fontconfig substitutes) its glyphs.
set -e
PACKAGES="mono-complete mono-fastcgi-server4 nginx cups printer-driver-cups-pdf xvfb libsqlite3-0 libgdiplus fonts-ipafont-gothic poppler-utils curl"
MISSING=""
for p in $PACKAGES; do
    dpkg -s $p > /dev/null 2>&1 || MISSING="$MISSING $p"
done
if [ -n "$MISSING" ]; then
    export DEBIAN_FRONTEND=noninteractive
    apt-get update -q
    apt-get install -y -q $MISSING < /dev/null
fi

pgrep -x cupsd > /dev/null || cupsd
for i in $(seq 1 40); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 0.25; done
lpstat -p PDF > /dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd 2> /dev/null
[ "$(lpstat -d 2>/dev/null)" = "system default destination: PDF" ] || lpadmin -d PDF
