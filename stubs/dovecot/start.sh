#!/bin/bash
# Starts the dovecot stand-in of the PEC mailbox in $1 (default /tmp/dovecot) and trusts its certificate in Mono.
DIR=${1:-/tmp/dovecot}
mkdir -p "$DIR/run" "$DIR/state" "$DIR/mail"
[ -f "$DIR/cert.pem" ] || openssl req -x509 -newkey rsa:2048 -nodes -days 365 -subj /CN=localhost -addext subjectAltName=DNS:localhost \
    -keyout "$DIR/key.pem" -out "$DIR/cert.pem" 2>/dev/null
echo "fatture:{PLAIN}fatture" > "$DIR/passwd"
# As root, the logins run as dovenull and the mail belongs to the dovecot user (dovecot refuses uid 0).
U=$(id -un); L=$U; [ "$(id -u)" = 0 ] && U=dovecot && L=dovenull && chown -R dovecot: "$DIR/mail"
sed "s|\$DIR|$DIR|g; s|\$UID|$(id -u $U)|; s|\$GID|$(id -g $U)|; s|\$USERNAME|$U|; s|\$LOGINUSER|$L|" "$(dirname "$0")/dovecot.conf" > "$DIR/dovecot.conf"
# Mono's TLS (btls) reads the machine's CA bundle: add the certificate there and sync Mono's store.
cp "$DIR/cert.pem" /usr/local/share/ca-certificates/pec-localhost.crt && update-ca-certificates >/dev/null 2>&1
cert-sync --quiet /etc/ssl/certs/ca-certificates.crt >/dev/null 2>&1
dovecot -c "$DIR/dovecot.conf"
