#!/bin/sh
# Stand-in for the device's .cab installer, \windows\wceload.exe: records its start in the device
# log, unpacks the cab named last on its command line into the application's folder (the folder
# above Rcv) and deletes the cab when that worked. A cab that does not unpack stays where it is.
echo "$0 $*" >> /var/log/device.log
for cab; do :; done
cab=$(printf '%s' "$cab" | tr '\\' /)
gcab -x -C "$(dirname "$(dirname "$cab")")" "$cab" >/dev/null 2>&1 && rm -f "$cab"
