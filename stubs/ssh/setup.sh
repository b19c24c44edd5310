#!/bin/sh
# Stands in for the remote host that the SSH link (SSH_Shell) reaches: starts Debian's own
# openssh-server (installed by .ci/run) on 127.0.0.1 port 22 with password and keyboard-interactive
# logins, and a test account whose commands find stubs/bin (the hcitool stand-in) on PATH.
# Run as root: "setup.sh" starts it, "setup.sh stop" stops it.
# Account: $OUT_SSH_USER / $OUT_SSH_PASSWORD (default outtest / outtest).
set -e
user=${OUT_SSH_USER:-outtest}
password=${OUT_SSH_PASSWORD:-outtest}
conf=/run/sshd-outsim.conf
pidfile=/run/sshd-outsim.pid
[ -f $pidfile ] && kill "$(cat $pidfile)" 2>/dev/null && sleep 0.5    # one started before
[ "${1:-}" = stop ] && exit 0
bin=$(cd "$(dirname "$0")/../bin" && pwd)
id "$user" >/dev/null 2>&1 || useradd -m -s /bin/sh "$user"
echo "$user:$password" | chpasswd
home=$(getent passwd "$user" | cut -d: -f6)
# A checkout the account cannot reach: it gets its own copy of the tools and the OUT program.
if ! su -s /bin/sh "$user" -c "test -x '$bin/hcitool' && test -r '$bin/../out/bin/OutSimulator.exe'"; then
    mkdir -p "$home/stubs/out"
    cp -r "$bin" "$home/stubs/" && cp -r "$bin/../out/bin" "$home/stubs/out/"
    chown -R "$user" "$home/stubs"
    bin=$home/stubs/bin
fi
ssh-keygen -A >/dev/null
mkdir -p /run/sshd
cat >$conf <<CONF
ListenAddress 127.0.0.1
Port 22
PidFile $pidfile
UsePAM yes
PasswordAuthentication yes
KbdInteractiveAuthentication yes
SetEnv PATH=$bin:/usr/local/bin:/usr/bin:/bin OUTSIM_STATE=$home/outsim.state
CONF
/usr/sbin/sshd -f $conf
