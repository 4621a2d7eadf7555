#!/usr/bin/env bash
# Stand-in for the building controller that MidarelIT and MidarelSFC talk to, on 127.0.0.1:
# Debian's vsftpd serves a folder that plays the controller's disk (FTP), and ControllerStandIn.exe
# (mono) answers the Telnet console and the multicast address search. A plain stand-in, not a
# rebuilt controller. It installs nothing (apt-get install vsftpd; the .ci/run does) and needs root
# (a local FTP user, ports 21/23, the multicast route).
#
#   start.sh [workdir]        start (stops an earlier instance of the same workdir first)
#   start.sh stop [workdir]   stop
#
# workdir (default /tmp/midarel-controller) gets disk/ (a fresh copy of ./disk at every start),
# vsftpd.conf, the logs and the pid files. Settings, by environment variable:
#   CONTROLLER_ADDRESS      127.0.0.1   address of every service
#   CONTROLLER_FTP_PORT     21          FTP control port (the programs give no port: 21)
#   CONTROLLER_PASV_PORTS   30000-30009 FTP passive data ports
#   CONTROLLER_TELNET_PORT  23          Telnet port (the programs give no port: 23)
#   CONTROLLER_USER         controller  FTP account (a local user, created if missing, home = /)
#   CONTROLLER_PASSWORD     controller  its password, also the Telnet password
#   CONTROLLER_TELNET_USER  (empty)     empty: Telnet asks "Password : " only (script "login <pass>
#                                       <prompt>"); a name: "login: " first ("login <user> <pass> <prompt>")
#   CONTROLLER_PROMPT       "controller# "  Telnet prompt
#   CONTROLLER_REBOOT_SECONDS 5         Telnet port closed this long after "reboot"
#   CONTROLLER_SEARCH_MODEL BMS-IWF0320 model name of the second address search reply (the Wi-Fi
#                                       control interface the multi search looks for); empty: none
#
# Disk (controller paths, "/" = workdir/disk):
#   /etc/rom_version         "<VERSION> 1.00", the Telnet "version" reply
#   /etc/ifcfg-eth0          IPADDR/NETMASK/GATEWAY, the Telnet "network" reply and the search reply
#   /data/setting/*.def      setting files; " * 1.00 (20/04/01)" data version in the first 4 lines
#   /data/schedule, /data/alarm, /data/report, /data/icon   one folder per truncate group
#   /data/trend/ (+ one level of sub-folders), /data/history/<yyyyMMdd>/ (date folders)
#   /data/backup             controller backup files
#   /data/searchlog          search-object logs
#   /data/bacnet             a BACnet interface's settings file named by its time (yyyyMMddHHmmss.bns)
#                            and definition files (floor.def, acname.def: "No,Name"), MidarelSFC File > download
#   /data/pulse              a power meter's pulse counts (DAILY.whm: "No,pulses") and def/WHM_CH.DEF
#                            (its channels: "No,device,channel,kWh per pulse"), MidarelSFC Tool > pulse check
#   /wwwroot/version.xml     web version (" * 1.00 (20/04/01)"), /wwwroot/layout/ layout files,
#   /wwwroot/location.txt    positions
# upgrade/versionup.zip (not copied to the disk): a sample MidarelIT Tool > Upgrade folder for this
# disk (ROM and WEB 1.00 -> 1.10; zip password "midarel", as Data/Script.xml gives it).
set -uo pipefail
here="$(cd "$(dirname "$0")" && pwd)"

action=start
if [ "${1:-}" = stop ]; then action=stop; shift; fi
work="${1:-/tmp/midarel-controller}"
address="${CONTROLLER_ADDRESS:-127.0.0.1}"
ftp_port="${CONTROLLER_FTP_PORT:-21}"
pasv_ports="${CONTROLLER_PASV_PORTS:-30000-30009}"
telnet_port="${CONTROLLER_TELNET_PORT:-23}"
user="${CONTROLLER_USER:-controller}"
password="${CONTROLLER_PASSWORD:-controller}"
telnet_user="${CONTROLLER_TELNET_USER:-}"
prompt="${CONTROLLER_PROMPT:-controller# }"
reboot_seconds="${CONTROLLER_REBOOT_SECONDS:-5}"
search_model="${CONTROLLER_SEARCH_MODEL-BMS-IWF0320}"
exe="$here/bin/Debug/net48/ControllerStandIn.exe"

stop() {
    # Only the process groups this script started (setsid makes each pid its group id).
    for name in console vsftpd; do
        if [ -f "$work/$name.pid" ]; then
            pid="$(cat "$work/$name.pid")"
            kill -- "-$pid" 2>/dev/null
            for _ in $(seq 1 50); do kill -0 "$pid" 2>/dev/null || break; sleep 0.1; done
            rm -f "$work/$name.pid"
        fi
    done
    if [ -f "$work/route" ]; then
        ip route del $(cat "$work/route") 2>/dev/null
        rm -f "$work/route"
    fi
}

# Waits until something accepts on address:port (bash /dev/tcp), at most 15 s.
wait_port() {
    for _ in $(seq 1 30); do
        (exec 3<>"/dev/tcp/$address/$1") 2>/dev/null && return 0
        sleep 0.5
    done
    return 1
}

if [ "$action" = stop ]; then
    stop
    echo "controller stand-in stopped ($work)"
    exit 0
fi

command -v vsftpd >/dev/null || { echo "vsftpd is missing: apt-get install vsftpd" >&2; exit 1; }
command -v mono >/dev/null || { echo "mono is missing" >&2; exit 1; }
if [ ! -f "$exe" ]; then
    dotnet build "$here/ControllerStandIn.vbproj" -nologo -v q >/dev/null || { echo "build of ControllerStandIn failed" >&2; exit 1; }
fi

mkdir -p "$work"
stop
rm -rf "$work/disk"
cp -r "$here/disk" "$work/disk"
mkdir -p "$work/empty"
chmod 755 "$work" "$work/empty"

# The FTP account: a local user whose home is "/", which always exists (local_root gives each
# instance its disk; vsftpd's PAM service wants a shell listed in /etc/shells).
if ! id "$user" >/dev/null 2>&1; then
    useradd --no-create-home --home-dir / --shell /bin/sh "$user" || exit 1
fi
echo "$user:$password" | chpasswd || exit 1
chown -R "$user:" "$work/disk"
echo "$user" > "$work/vsftpd.users"

cat > "$work/vsftpd.conf" <<EOF
listen=YES
listen_ipv6=NO
listen_address=$address
listen_port=$ftp_port
background=NO
anonymous_enable=NO
local_enable=YES
write_enable=YES
local_umask=022
userlist_enable=YES
userlist_deny=NO
userlist_file=$work/vsftpd.users
chroot_local_user=YES
allow_writeable_chroot=YES
local_root=$work/disk
pasv_enable=YES
pasv_address=$address
pasv_min_port=${pasv_ports%-*}
pasv_max_port=${pasv_ports#*-}
port_enable=YES
connect_from_port_20=NO
use_localtime=YES
secure_chroot_dir=$work/empty
pam_service_name=vsftpd
xferlog_enable=YES
vsftpd_log_file=$work/vsftpd.log
log_ftp_protocol=YES
seccomp_sandbox=NO
EOF

setsid vsftpd "$work/vsftpd.conf" >"$work/vsftpd.out" 2>&1 </dev/null &
echo $! > "$work/vsftpd.pid"

args=(--disk "$work/disk" --address "$address" --telnet-port "$telnet_port" --password "$password"
      --prompt "$prompt" --reboot-seconds "$reboot_seconds" --search-model "$search_model")
[ -n "$telnet_user" ] && args+=(--user "$telnet_user")
setsid mono "$exe" "${args[@]}" >"$work/console.log" 2>&1 </dev/null &
echo $! > "$work/console.pid"

# The programs' multicast search (224.0.0.1:31048) follows the routing table; a route over lo
# keeps it on this machine.
if ! ip route get 224.0.0.1 2>/dev/null | grep -q " dev lo "; then
    if ip route add 224.0.0.1/32 dev lo src "$address" 2>/dev/null; then
        echo "224.0.0.1/32 dev lo" > "$work/route"
    else
        echo "warning: no route of 224.0.0.1 over lo; the address search would leave this machine" >&2
    fi
fi

failed=0
wait_port "$ftp_port" || { echo "vsftpd did not start, see $work/vsftpd.out" >&2; failed=1; }
wait_port "$telnet_port" || { echo "ControllerStandIn did not start, see $work/console.log" >&2; failed=1; }
if [ $failed -ne 0 ]; then
    stop
    exit 1
fi
echo "controller stand-in on $address: ftp $ftp_port (passive $pasv_ports), telnet $telnet_port, address search 224.0.0.1:31048"
echo "login $user / $password; disk $work/disk; stop: $0 stop $work"
