#!/usr/bin/env bash
# bash run.sh test | installer | uninstaller
#   test: builds everything and runs the tests; installer, uninstaller: builds and starts it.
# As root, in private network and host name namespaces (loopback the only address, the machine
# name upper case as on Windows), with vsftpd on 127.0.0.1:21 standing for the vendor's FTP
# server, under Mono with MONO_IOMAP=all, on DISPLAY (Xvfb when it is unset). The programs see
# run/drive as the system drive (SystemDrive) and run/hklm as HKEY_LOCAL_MACHINE; the installer
# gets the SQL Server stand-in (instance LIVEDDM, catalogue in run/sql). The tests use folders of
# their own and start their own stand-in.
set -eu
cd "$(dirname "$0")"
top=$PWD
case "${1:-}" in test | installer | uninstaller) ;; *) echo "usage: bash run.sh test|installer|uninstaller" >&2; exit 2 ;; esac
if [ -z "${LIVEDDM_NETNS:-}" ]; then
  dotnet build LiveDDM.slnx -nologo -v q
  grep -q ' ftp.vendor.example$' /etc/hosts || echo '127.0.0.1 ftp.vendor.example' >> /etc/hosts
  LIVEDDM_NETNS=1 exec unshare -n -u bash "$0" "$1"
fi
ip link set lo up
hostname "$(hostname | tr '[:lower:]' '[:upper:]')" # as Windows gives its machine names
work=$(mktemp -d)
mkdir -p "$work/empty" "$work/home" "$work/hklm"
printf 'listen=YES\nlisten_address=127.0.0.1\nlisten_port=21\nanonymous_enable=YES\nseccomp_sandbox=NO\nbackground=YES\nsecure_chroot_dir=%s\n' "$work/empty" > "$work/vsftpd.conf"
vsftpd "$work/vsftpd.conf"
trap 'kill $(jobs -p) 2> /dev/null || true; pkill -f "vsftpd $work/vsftpd.conf"; rm -rf "$work"' EXIT
if [ -z "${DISPLAY:-}" ]; then
  Xvfb -displayfd 3 -screen 0 1024x768x24 3> "$work/display" 2> /dev/null &
  while [ ! -s "$work/display" ]; do sleep 0.1; done
  export DISPLAY=":$(cat "$work/display")"
fi
export MONO_IOMAP=all
if [ "$1" = test ]; then
  cd tests/bin/Debug/net48
  TMPDIR="$work" HOME="$work/home" MONO_REGISTRY_PATH="$work/hklm" mono xunit.console.exe LiveDDM.Tests.dll -parallel none -appdomains denied -noshadow
  exit
fi
export SystemDrive=$top/run/drive MONO_REGISTRY_PATH=$top/run/hklm
mkdir -p "$SystemDrive/SYSTEM32" "$MONO_REGISTRY_PATH/LocalMachine/software/microsoft/windows/currentversion/uninstall"
if [ "$1" = uninstaller ]; then
  exe=$top/LiveDDMUninstaller/src/bin/Debug/net48/LiveDDMUninstaller.exe
  [ -f "$SystemDrive/SYSTEM32/LiveDDMUninstaller.exe" ] && exe=$SystemDrive/SYSTEM32/LiveDDMUninstaller.exe
  mono "$exe"
else
  mono stubs/SqlServer/bin/Debug/net48/SqlServer.exe "$top/run/sql" 1433 LIVEDDM > "$work/sql.log" &
  mono "$top/LiveDDMInstall/src/bin/Debug/net48/LiveDDMInstall.exe"
fi
