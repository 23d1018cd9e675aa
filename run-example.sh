#!/usr/bin/env bash
# Runs the example (examples/Ejemplo): installs Mono and the SMTP server from Debian when missing,
# builds, makes a test certificate and key with openssl, starts the stand-ins on 127.0.0.1,
# stamps one invoice with MONO_IOMAP=all and prints its UUID, XML and PDF paths.
set -euo pipefail
cd "$(dirname "$0")"
. stubs/services.sh
install_debian_packages
dotnet build
CERTS="$(mktemp -d)"
trap 'stop_services; rm -rf "$CERTS"' EXIT
# A self-signed RSA certificate whose serial number is SAT's ASCII form of 30001000000500003416,
# and its key as SAT ships it: encrypted PKCS#8 DER.
openssl genpkey -algorithm RSA -pkeyopt rsa_keygen_bits:2048 -out "$CERTS/key.pem" 2>/dev/null
openssl pkcs8 -topk8 -v2 des3 -v2prf hmacWithSHA1 -in "$CERTS/key.pem" -outform DER -out "$CERTS/ejemplo.key" -passout pass:12345678a
openssl req -new -x509 -key "$CERTS/key.pem" -subj "/CN=EMPRESA DE PRUEBA SA DE CV/O=EMPRESA DE PRUEBA SA DE CV/x500UniqueIdentifier=EPR010101AB1" \
  -set_serial 0x3330303031303030303030353030303033343136 -days 365 -sha256 -outform DER -out "$CERTS/ejemplo.cer"
start_services
MONO_IOMAP=all mono examples/Ejemplo/bin/Debug/net48/Ejemplo.exe "$CERTS/ejemplo.cer" "$CERTS/ejemplo.key" 12345678a
