#!/bin/sh
# Device stand-in: lays the handheld's folders at this machine's root and puts a small stand-in
# program under each device program path. Each one records its path and arguments in
# /var/log/device.log; the .cab installer \windows\wceload.exe also installs (wceload.sh). The
# device ignores case, so every other spelling that the code uses of a folder or program is a link
# to the one folder or program. Run once as root.
set -e
here=$(cd "$(dirname "$0")" && pwd)
log=/var/log/device.log

link() { [ -e "$2" ] || ln -s "$1" "$2"; }

mkdir -p /Application/TundraBackup /Application/CYNENIA/Rcv /Application/TPD/Rcv /Application/TPDR/Rcv \
         "/Program Files/Tundra" "/Program Files/DALSALORApps/NetworkConfig" /windows/startup
link Application /application
link TundraBackup /Application/TundraBackUp
link CYNENIA /Application/cynenia
link TPD /Application/tpd
link TPDR /Application/tpdr
link "Program Files" "/Program files"
link Tundra "/Program Files/tundra"
link windows /Windows

touch $log && chmod 666 $log
for program in /windows/ctlpnl.exe /windows/explorer.exe /windows/iesample.exe /windows/unload_cab.exe \
               /windows/MCKiosk.exe /windows/unload.exe /windows/regmerge.exe /windows/startup/commloader.exe \
               /Application/warmboot.exe /Application/cemobi.exe \
               "/Program Files/DALSALORApps/NetworkConfig/NetworkConfig.exe"; do
    printf '#!/bin/sh\necho "$0 $*" >> %s\n' $log > "$program"
    chmod 755 "$program"
done
ln -sf MCKiosk.exe /windows/mckiosk.exe
cp "$here/wceload.sh" /windows/wceload.exe && chmod 755 /windows/wceload.exe
