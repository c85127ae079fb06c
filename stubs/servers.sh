#!/bin/bash
# Stand-in for the outside servers Easys talks to (its mail provider and its FTP cloud/update hosts):
# Debian's dovecot (IMAP/POP3), postfix (SMTP) and vsftpd (FTP), all on loopback, and a PDF printer (CUPS), with the users and
# files the code names. Run as root on Debian:  stubs/servers.sh [start|stop]   (start is the default;
# running it again restarts the servers with the same users and refreshes the served files).
set -e
ROOT=$(cd "$(dirname "$0")/.." && pwd)
ETC=/etc/easys-servers
FTPDIR=/srv/easys-ftp
FTPPID=/run/easys-vsftpd.pid
MAILUSER=easystest MAILPW=easystest
HOSTS="updates.example cloud.example cloud.web.example cloud.files.example files.example mail.example"
# FTP users (name:password) taken from the code; all share one folder, $FTPDIR.
FTPUSERS=("FTP_USER:FTP_PASSWORD" "ftpuser:<FTP_PASSWORD>" "cloudbenutzer:PASSWORT_PLATZHALTER"
          "notes:FTP_PASSWORD")
# ("<FTP_USER>" of ListFtpFiles is not possible: vsftpd refuses user names that start with "<".)

stop_all() {
    if [ -f "$FTPPID" ] && kill -0 "$(cat $FTPPID)" 2>/dev/null; then kill "$(cat $FTPPID)"; fi
    rm -f "$FTPPID"
    if command -v postfix >/dev/null && postfix status >/dev/null 2>&1; then postfix stop; fi
    if [ -f /run/dovecot/master.pid ] && kill -0 "$(cat /run/dovecot/master.pid)" 2>/dev/null; then doveadm stop; fi
    sleep 1
}
if [ "$1" = stop ]; then stop_all; echo "Servers stopped."; exit 0; fi

# --- packages ---
PKGS="dovecot-imapd dovecot-pop3d postfix vsftpd db-util openssl ca-certificates ca-certificates-mono zip cups printer-driver-cups-pdf"
if ! dpkg -s $PKGS >/dev/null 2>&1; then
    echo "postfix postfix/main_mailer_type select Local only" | debconf-set-selections
    echo "postfix postfix/mailname string mail.example" | debconf-set-selections
    apt-get -o DPkg::Lock::Timeout=600 update -qq
    DEBIAN_FRONTEND=noninteractive apt-get -o DPkg::Lock::Timeout=600 install -y -qq $PKGS >/dev/null
    for s in dovecot postfix vsftpd; do service $s stop >/dev/null 2>&1 || true; done  # package starts, if any
fi
stop_all

# --- host names of the code -> this machine ---
sed -i '/# easys-servers$/d' /etc/hosts
echo "127.0.0.1 $HOSTS # easys-servers" >> /etc/hosts

# --- certificate for localhost / mail.example, from a local CA that the system and Mono trust ---
mkdir -p $ETC && chmod 755 $ETC
if [ ! -f $ETC/localhost.crt ]; then
    openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=Easys Test CA" \
        -keyout $ETC/ca.key -out $ETC/ca.crt 2>/dev/null
    openssl req -newkey rsa:2048 -nodes -subj "/CN=localhost" -keyout $ETC/localhost.key -out $ETC/localhost.csr 2>/dev/null
    printf "subjectAltName=DNS:localhost,DNS:mail.example,IP:127.0.0.1\nextendedKeyUsage=serverAuth\n" > $ETC/ext.cnf
    openssl x509 -req -in $ETC/localhost.csr -CA $ETC/ca.crt -CAkey $ETC/ca.key -CAcreateserial -days 3650 \
        -extfile $ETC/ext.cnf -out $ETC/localhost.crt 2>/dev/null
    chmod 600 $ETC/*.key
fi
cp $ETC/ca.crt /usr/local/share/ca-certificates/easys-test-ca.crt
update-ca-certificates >/dev/null 2>&1
cert-sync --quiet /etc/ssl/certs/ca-certificates.crt >/dev/null

# --- mail user ---
id $MAILUSER >/dev/null 2>&1 || useradd -m -s /usr/sbin/nologin $MAILUSER
echo "$MAILUSER:$MAILPW" | chpasswd

# --- dovecot: IMAP 143/993, POP3 110/995, Maildir, Drafts/Sent/Trash auto-created ---
cat > /etc/dovecot/local.conf <<EOF
listen = 127.0.0.1
protocols = imap pop3
mail_location = maildir:~/Maildir
disable_plaintext_auth = no
auth_mechanisms = plain login
ssl = yes
ssl_cert = <$ETC/localhost.crt
ssl_key = <$ETC/localhost.key
log_path = /var/log/dovecot.log
namespace inbox {
  mailbox Drafts {
    auto = subscribe
  }
  mailbox Sent {
    auto = subscribe
  }
  mailbox Trash {
    auto = subscribe
  }
}
service auth {
  unix_listener /var/spool/postfix/private/auth {
    mode = 0660
    user = postfix
    group = postfix
  }
}
EOF

# --- postfix: SMTP 25 and 587 (STARTTLS, AUTH through dovecot); every recipient lands in $MAILUSER's Maildir ---
postconf -e "myhostname = mail.example" "mydestination = mail.example, localhost" \
    "inet_interfaces = loopback-only" "inet_protocols = ipv4" "home_mailbox = Maildir/" \
    "virtual_alias_maps = static:$MAILUSER" "maillog_file = /var/log/postfix.log" \
    "smtpd_tls_cert_file = $ETC/localhost.crt" "smtpd_tls_key_file = $ETC/localhost.key" \
    "smtpd_tls_security_level = may" "smtpd_sasl_type = dovecot" "smtpd_sasl_path = private/auth" \
    "smtpd_sasl_auth_enable = yes" "compatibility_level = 3.6"
postconf -M "submission/inet=submission inet n - n - - smtpd"
postconf -F "*/*/chroot = n"
newaliases

# --- vsftpd: FTP 21, virtual users (PAM userdb) mapped onto the local user easysftp, root $FTPDIR ---
id easysftp >/dev/null 2>&1 || useradd -r -d $FTPDIR -s /usr/sbin/nologin easysftp
mkdir -p $FTPDIR/html /var/run/vsftpd/empty
: > $ETC/ftpusers.txt
for u in "${FTPUSERS[@]}"; do printf '%s\n%s\n' "${u%%:*}" "${u#*:}" >> $ETC/ftpusers.txt; done
rm -f $ETC/ftpusers.db; db_load -T -t hash -f $ETC/ftpusers.txt $ETC/ftpusers.db; chmod 600 $ETC/ftpusers.*
printf "auth required pam_userdb.so db=$ETC/ftpusers\naccount required pam_userdb.so db=$ETC/ftpusers\n" > /etc/pam.d/vsftpd-easys
cat > $ETC/vsftpd.conf <<EOF
listen=YES
listen_ipv6=NO
listen_address=127.0.0.1
background=NO
anonymous_enable=NO
local_enable=YES
write_enable=YES
local_umask=022
guest_enable=YES
guest_username=easysftp
virtual_use_local_privs=YES
local_root=$FTPDIR
chroot_local_user=YES
allow_writeable_chroot=YES
pam_service_name=vsftpd-easys
secure_chroot_dir=/var/run/vsftpd/empty
pasv_min_port=40000
pasv_max_port=40100
seccomp_sandbox=NO
isolate=NO
isolate_network=NO
xferlog_enable=YES
vsftpd_log_file=/var/log/vsftpd-easys.log
EOF
# served files: update check (ab2017.txt, rsk.exe), update package, cloud command, cloud size
echo "26.1.1 Easys Version 26.1.1 ist verfügbar (Testserver)." > $FTPDIR/ab2017.txt
if [ -f "$ROOT/001_Easy/Programmdaten/rsk.exe" ]; then cp "$ROOT/001_Easy/Programmdaten/rsk.exe" $FTPDIR/rsk.exe
else printf 'haus 1\nhäuser 1\nstraße 1\n' > $FTPDIR/rsk.exe; fi
echo "öffne notizen" > $FTPDIR/befehl.txt
echo "2000000000" > $FTPDIR/sizecloud.txt
: > $FTPDIR/ilmesnew.txt   # cloud activation list: left empty (no keys are made)
echo "Easys Testserver" > $FTPDIR/html/index.html
T=$(mktemp -d); echo "Update-Testdatei vom Easys-Testserver" > $T/esupdate-test.txt
rm -f $FTPDIR/esupd92778.zip; zip -qj $FTPDIR/esupd92778.zip $T/esupdate-test.txt; rm -rf $T
chown -R easysftp: $FTPDIR

# --- start ---
dovecot < /dev/null >> /var/log/dovecot.log 2>&1
postfix start >/dev/null 2>&1
setsid vsftpd $ETC/vsftpd.conf >> /var/log/vsftpd-easys.log 2>&1 < /dev/null &
echo $! > $FTPPID
# the printer: CUPS with the PDF queue of cups-pdf (writes to ~/PDF), the default destination
pgrep -x cupsd >/dev/null || cupsd
sleep 1
lpstat -v PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -E -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
lpadmin -d PDF
sleep 1

cat <<EOF
Easys test servers on 127.0.0.1 (stop: $0 stop; logs /var/log/{dovecot,postfix,vsftpd-easys}.log)
  /etc/hosts: $HOSTS -> 127.0.0.1
  Certificate: CN=localhost (also mail.example, 127.0.0.1), CA $ETC/ca.crt trusted by system and Mono
  Mail user: $MAILUSER / $MAILPW, address $MAILUSER@mail.example (every recipient address lands here)
    IMAP localhost:143 (STARTTLS) and 993 (SSL); POP3 localhost:110 and 995 (SSL); folders INBOX Drafts Sent Trash
    SMTP localhost:25 and 587 (STARTTLS optional, AUTH PLAIN/LOGIN with the mail user optional)
  FTP localhost:21 (passive 40000-40100), folder $FTPDIR, users (name / password):
$(for u in "${FTPUSERS[@]}"; do echo "    ${u%%:*} / ${u#*:}"; done)
  Files: $(cd $FTPDIR && ls | tr '\n' ' ')
  Printer: PDF (CUPS, cups-pdf), the default; PDFs in ~/PDF
EOF
