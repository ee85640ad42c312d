#!/usr/bin/env bash
# Stand-in for the plotter: a CUPS print queue named Plotter (the HP LaserJet driver of CUPS's
# samples) that prints to /dev/null. Starts cupsd when it is not running and adds the queue when
# it is missing, so the Print tab lists it with its paper sizes. Needs root.
set -e
if ! grep -q '^FileDevice Yes' /etc/cups/cups-files.conf; then
    echo 'FileDevice Yes' >> /etc/cups/cups-files.conf
    pkill -x cupsd && sleep 1 || true
fi
pgrep -x cupsd > /dev/null || cupsd
for i in $(seq 50); do lpstat -r > /dev/null 2>&1 && break; sleep 0.2; done
lpstat -p Plotter > /dev/null 2>&1 || lpadmin -p Plotter -E -v file:///dev/null -m drv:///sample.drv/laserjet.ppd 2> /dev/null
