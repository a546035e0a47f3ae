#!/usr/bin/env bash
# Makes the localhost certificate of the web service stand-in (once) and adds it to the machine's
# trust store, so that Mono's HttpWebRequest verifies it. Needs root, openssl and ca-certificates-mono.
set -eu
cd "$(dirname "$0")"
if [ ! -f localhost.crt ] || [ ! -f localhost.key ]; then
  # A subject of its own for each certificate: Mono's store names its files by subject, and one
  # with the subject of an older certificate would be dropped along with it.
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=localhost/serialNumber=$(date +%s%N)" \
    -addext "subjectAltName=DNS:localhost,IP:127.0.0.1,IP:::1" -addext "basicConstraints=critical,CA:TRUE" \
    -keyout localhost.key -out localhost.crt 2>/dev/null
fi
if ! cmp -s localhost.crt /usr/local/share/ca-certificates/attendance-stub-localhost.crt; then
  cp localhost.crt /usr/local/share/ca-certificates/attendance-stub-localhost.crt
  update-ca-certificates >/dev/null
fi
