#!/bin/bash
# Stand-in for the SSH/SFTP service of a controller in the tests: a separate OpenSSH server (Debian's
# openssh-server) on 127.0.0.1 port 22, with its own config, host key and a throwaway user, for
# tests/Midarel.Tests/DartSshTests.vb. Port 22 because Midarel.IT's DartSftpClient and DartSshClient always use it.
#   bash stubs/Dart.Ssh/test-sshd.sh        set up and (re)start it
#   bash stubs/Dart.Ssh/test-sshd.sh stop   stop it
# Needs root and the apt package openssh-server.
set -euo pipefail

DIR=/tmp/midarel-test-sshd
USER_NAME=midareltest
USER_PASSWORD=midareltest
PIDFILE=$DIR/sshd.pid

stop() {
  local pid
  pid=$(cat "$PIDFILE" 2>/dev/null || true)
  if [ -n "$pid" ] && kill -0 "$pid" 2>/dev/null; then
    kill "$pid"
    for _ in $(seq 50); do kill -0 "$pid" 2>/dev/null || break; sleep 0.1; done
  fi
  rm -f "$PIDFILE"
}

if [ "${1:-}" = stop ]; then stop; exit 0; fi

[ -x /usr/sbin/sshd ] || { echo "test-sshd.sh: /usr/sbin/sshd missing (apt-get install -y openssh-server)" >&2; exit 1; }

mkdir -p "$DIR" /run/sshd
[ -f "$DIR/ssh_host_ed25519_key" ] || ssh-keygen -q -t ed25519 -N '' -f "$DIR/ssh_host_ed25519_key"

id "$USER_NAME" >/dev/null 2>&1 || useradd -m -s /bin/bash "$USER_NAME"
echo "$USER_NAME:$USER_PASSWORD" | chpasswd

cat > "$DIR/sshd_config" <<CONF
ListenAddress 127.0.0.1
Port 22
HostKey $DIR/ssh_host_ed25519_key
PidFile $PIDFILE
UsePAM no
PasswordAuthentication yes
KbdInteractiveAuthentication no
PubkeyAuthentication no
PermitRootLogin no
AllowUsers $USER_NAME
PrintMotd no
Subsystem sftp internal-sftp
CONF

stop
/usr/sbin/sshd -f "$DIR/sshd_config" -E "$DIR/sshd.log"
for _ in $(seq 50); do
  (exec 3<>/dev/tcp/127.0.0.1/22) 2>/dev/null && { echo "test sshd on 127.0.0.1:22 (pid $(cat "$PIDFILE"))"; exit 0; }
  sleep 0.1
done
echo "test-sshd.sh: sshd did not start, see $DIR/sshd.log" >&2
exit 1
