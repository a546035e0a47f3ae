#!/usr/bin/env bash
# Makes the localhost certificate of the web service stand-in (once) and adds it to the machine's
# trust store, so that Mono's HttpWebRequest verifies it. Needs root, openssl and ca-certificates-mono.
set -eu
cd "$(dirname "$0")"
if [ ! -f localhost.crt ] || [ ! -f localhost.key ]; then
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=localhost" \
    -addext "subjectAltName=DNS:localhost,IP:127.0.0.1,IP:::1" -addext "basicConstraints=critical,CA:TRUE" \
    -keyout localhost.key -out localhost.crt 2>/dev/null
fi
if ! cmp -s localhost.crt /usr/local/share/ca-certificates/attendance-stub-localhost.crt; then
  cp localhost.crt /usr/local/share/ca-certificates/attendance-stub-localhost.crt
  update-ca-certificates >/dev/null
fi
