#!/usr/bin/env bash
# Puts a self-signed signing certificate with its private key into the current user's "My" store
# (Mono's store), for runs and tests of ObraRix. Usage: add-signing-cert.sh [subject CN]
set -euo pipefail
cn="${1:-ObraRix test signer}"
dir=$(mktemp -d)
openssl req -x509 -newkey rsa:2048 -nodes -days 365 -subj "/CN=$cn" \
  -keyout "$dir/key.pem" -out "$dir/cert.pem" 2>/dev/null
openssl pkcs12 -export -inkey "$dir/key.pem" -in "$dir/cert.pem" -out "$dir/f.p12" -passout pass:PW \
  -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1
certmgr -add -c -p PW My "$dir/f.p12" >/dev/null
certmgr -importKey -c -p PW My "$dir/f.p12" >/dev/null
cert-sync --user "$dir/cert.pem" >/dev/null
openssl x509 -in "$dir/cert.pem" -noout -serial | cut -d= -f2
rm -rf "$dir"
