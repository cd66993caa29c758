#!/bin/bash
# Sets up and starts the local servers UpdateManager's jobs talk to (run as root, Debian):
#   HTTPS/HTTP  apache2  https://files.example/files/...   (root /srv/um-www)
#   FTP         vsftpd   ftp://files.example/files/...     user FTP_USERNAME_1 / FTP_PASSWORD_1
#   SMTP        aiosmtpd mail.vendor.example:587 STARTTLS, any login; mail in /var/tmp/um-mail
#   Printer     cups     default printer PDF (cups-pdf), jobs in /var/tmp/qp-print (start-printer.sh)
# Safe to run again: it refreshes the config and data and restarts the servers.
set -euo pipefail

SEASON=${UM_SEASON:-2024}                       # assembly version Major
SEASON_SUB=${UM_SEASON_SUB:-fall}               # Minor 1 => "fall"
SEASON_AND_SUB=$SEASON$SEASON_SUB
HOSTS="files.example files-two.example stats.example mail.vendor.example"
FTP_USER=FTP_USERNAME_1                         # ModFtp.FtpConnectInfoGet(BrideRexCom)
FTP_PASS=FTP_PASSWORD_1
ROOT=/srv/um-www                                # Hostname "https://files.example/files" => $ROOT/files
CERTDIR=/etc/um-servers
MAILDIR=${UM_MAILDIR:-/var/tmp/um-mail}
HERE=$(cd "$(dirname "$0")" && pwd)
export DEBIAN_FRONTEND=noninteractive

[ "$(id -u)" = 0 ] || { echo "run as root" >&2; exit 1; }

# 1. Packages
need=()
for p in apache2 vsftpd python3-aiosmtpd openssl ca-certificates; do
  dpkg -s "$p" >/dev/null 2>&1 || need+=("$p")
done
if [ ${#need[@]} -gt 0 ]; then
  apt-get update -qq
  apt-get install -y -qq --no-install-recommends "${need[@]}" >/dev/null
fi

# 2. Host names -> 127.0.0.1 (the hosts file may be bind-mounted, so rewrite it in place)
if ! grep -q "^127.0.0.1 $HOSTS # um-test-servers$" /etc/hosts; then
  tmp=$(grep -v '# um-test-servers$' /etc/hosts || true)
  printf '%s\n127.0.0.1 %s # um-test-servers\n' "$tmp" "$HOSTS" > /etc/hosts
fi

# 3. Certificates: a local CA and a server certificate for all the host names
mkdir -p "$CERTDIR"
if [ ! -s "$CERTDIR/server.crt" ]; then
  san=$(printf 'DNS:%s,' $HOSTS)IP:127.0.0.1
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=UpdateManager Test CA" \
    -keyout "$CERTDIR/ca.key" -out "$CERTDIR/ca.crt" 2>/dev/null
  openssl req -newkey rsa:2048 -nodes -subj "/CN=files.example" \
    -keyout "$CERTDIR/server.key" -out "$CERTDIR/server.csr" 2>/dev/null
  printf 'subjectAltName=%s\nbasicConstraints=CA:FALSE\nextendedKeyUsage=serverAuth\n' "$san" > "$CERTDIR/ext.cnf"
  openssl x509 -req -in "$CERTDIR/server.csr" -CA "$CERTDIR/ca.crt" -CAkey "$CERTDIR/ca.key" \
    -CAcreateserial -days 3650 -extfile "$CERTDIR/ext.cnf" -out "$CERTDIR/server.crt" 2>/dev/null
fi
if ! cmp -s "$CERTDIR/ca.crt" /usr/local/share/ca-certificates/um-test-ca.crt; then
  cp "$CERTDIR/ca.crt" /usr/local/share/ca-certificates/um-test-ca.crt
  update-ca-certificates >/dev/null 2>&1
fi
# Mono's own store. If mono comes later, Debian's ca-certificates-mono imports the system bundle.
if command -v cert-sync >/dev/null; then
  cert-sync --quiet /etc/ssl/certs/ca-certificates.crt
  mono_trust="mono trusts the CA (cert-sync done)"
else
  mono_trust="mono not installed yet (ca-certificates-mono will import the CA)"
fi

# 4. Served tree and sample data (FTP and HTTPS see the same folders)
UPD=$ROOT/files/UpdateManager/$SEASON_AND_SUB
SELF=$ROOT/files/UpdateManager/selfupdate      # a newer UpdateManager.exe, for the self-update test
QUES=$ROOT/files/Question-Pro/$SEASON_AND_SUB    # QuestionPro's Download
mkdir -p "$UPD" "$SELF" "$QUES" "$ROOT/files/announcements" "$ROOT/files/Users" \
  "$ROOT/files/app/question-pro_sync" "$ROOT/files/app/question-pro_codes"   # Export to Device uploads
cp "$HERE/data/Manifest.xml" "$HERE"/data/Sample.* "$UPD/"
cp "$HERE"/data/*.qshare "$QUES/"
cp "$HERE/data/Manifest.xml" "$HERE"/data/UpdateManager.exe.* "$SELF/"
cp "$HERE/data/updatemanager.html" "$ROOT/files/announcements/"

# 5. FTP user with write access under /files
id "$FTP_USER" >/dev/null 2>&1 || useradd --badname -M -d "$ROOT" -s /bin/bash "$FTP_USER"
echo "$FTP_USER:$FTP_PASS" | chpasswd
chown root:root "$ROOT" && chmod 755 "$ROOT"
chown -R "$FTP_USER": "$ROOT/files" && chmod -R a+rX "$ROOT/files"

# 6. Apache
sed -e "s#@ROOT@#$ROOT#g" -e "s#@CERTDIR@#$CERTDIR#g" "$HERE/apache-um.conf" > /etc/apache2/sites-available/um-servers.conf
a2enmod -q ssl autoindex >/dev/null
a2dissite -q 000-default >/dev/null 2>&1 || true
a2ensite -q um-servers >/dev/null
apache2ctl configtest 2>/dev/null || apache2ctl configtest
apache2ctl restart >/dev/null   # starts it when not running

# 7. vsftpd (our own instance; stop one Debian's init script may have started)
stop_ours() {   # stop the process a previous run started, if it is still that program
  local pid; pid=$(cat "$1" 2>/dev/null) || return 0
  if grep -qa "$2" "/proc/$pid/cmdline" 2>/dev/null; then kill "$pid"; sleep 0.5; fi
}
stop_ours /run/um-vsftpd.pid vsftpd
if [ -x /etc/init.d/vsftpd ] && /etc/init.d/vsftpd status >/dev/null 2>&1; then /etc/init.d/vsftpd stop >/dev/null; fi
mkdir -p /var/run/vsftpd/empty
sed "s#@ROOT@#$ROOT#g" "$HERE/vsftpd.conf" > /etc/um-vsftpd.conf
nohup vsftpd /etc/um-vsftpd.conf >/var/log/um-vsftpd.out 2>&1 &
echo $! > /run/um-vsftpd.pid

# 8. SMTP on 587
mkdir -p "$MAILDIR" && chmod 1777 "$MAILDIR"
stop_ours /run/um-smtp.pid smtp-server.py
nohup /usr/bin/python3 "$HERE/smtp-server.py" "$CERTDIR/server.crt" "$CERTDIR/server.key" "$MAILDIR" 587 \
  >/var/log/um-smtp.log 2>&1 &
echo $! > /run/um-smtp.pid

# 9. Wait for the ports
wait_port() {
  for _ in $(seq 50); do (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null && return 0; sleep 0.2; done
  echo "port $1 does not answer" >&2; return 1
}
for p in 80 443 21 587; do wait_port $p; done
echo "https  https://files.example/files/UpdateManager/$SEASON_AND_SUB/ (also http:80), root $ROOT"
echo "ftp    ftp://files.example/files/UpdateManager/ user $FTP_USER pass $FTP_PASS (pid $(cat /run/um-vsftpd.pid))"
echo "smtp   mail.vendor.example:587 STARTTLS, any AUTH; mail in $MAILDIR/<n>.eml (pid $(cat /run/um-smtp.pid))"
echo "tls    CA $CERTDIR/ca.crt in the system store; $mono_trust"

# 10. The printer stand-in for QuestionPro's Print, Print Preview and List > Print
bash "$HERE/start-printer.sh"
