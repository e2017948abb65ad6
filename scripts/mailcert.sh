#!/usr/bin/env bash
# Makes a local CA and a localhost certificate for the stand-in mail server (stubs/SmtpServer) and has the
# system and Mono trust that CA. Usage: scripts/mailcert.sh DIR  -> DIR/ca.crt, DIR/server.p12 (password "smtp").
# Idempotent: keeps existing files, installs the CA only when the stores lack it. Needs root, openssl,
# ca-certificates and ca-certificates-mono (cert-sync).
set -euo pipefail
d=${1:?usage: mailcert.sh DIR}
mkdir -p "$d" && cd "$d"
if [ ! -s server.p12 ] || [ ! -s ca.crt ]; then
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=SmtpServer stand-in CA" \
    -keyout ca.key -out ca.crt 2>/dev/null
  openssl req -newkey rsa:2048 -nodes -subj /CN=localhost -keyout server.key -out server.csr 2>/dev/null
  printf 'subjectAltName=DNS:localhost,IP:127.0.0.1,DNS:127.0.0.1\nextendedKeyUsage=serverAuth\nbasicConstraints=CA:FALSE\n' >server.ext
  openssl x509 -req -in server.csr -CA ca.crt -CAkey ca.key -CAcreateserial -days 3650 \
    -extfile server.ext -out server.crt 2>/dev/null
  openssl pkcs12 -export -legacy -in server.crt -inkey server.key -certfile ca.crt -passout pass:smtp -out server.p12
  rm -f server.csr server.ext ca.srl
fi
sys=/usr/local/share/ca-certificates/smtp-standin-ca.crt
mono=/usr/share/.mono/new-certs/Trust/$(openssl x509 -noout -subject_hash -in ca.crt).0
der() { openssl x509 -outform der -in "$1" 2>/dev/null; }
if ! cmp -s ca.crt "$sys" || ! cmp -s <(der ca.crt) <(der "$mono"); then
  cp ca.crt "$sys"
  update-ca-certificates >/dev/null 2>&1
  cert-sync --quiet /etc/ssl/certs/ca-certificates.crt >/dev/null
fi
