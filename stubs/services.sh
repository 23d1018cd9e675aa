# Starts and stops the stand-ins on 127.0.0.1 (sourced by test.sh and run-example.sh).
# PAC (stamping service) on port 18080, SAT catalog service on 18081. The mail test starts its own
# SMTP server (Debian's python3-aiosmtpd) on 18026.
STUBS_DIR="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
export PATH="$STUBS_DIR:$PATH"   # vbnc, for CompilaCodigo under Mono

install_debian_packages() {
  if ! command -v mono >/dev/null || ! command -v openssl >/dev/null || ! /usr/bin/python3 -c 'import aiosmtpd' 2>/dev/null; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete python3-aiosmtpd openssl
  fi
}

wait_port() {
  for _ in $(seq 1 100); do
    (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null && return 0
    sleep 0.2
  done
  echo "stand-in on port $1 did not start" >&2; return 1
}

start_services() {
  STUB_PIDS=""
  mono "$STUBS_DIR/PacService/bin/Debug/net48/PacService.exe" 18080 "${PAC_DATA:-$(mktemp -d)}" & STUB_PIDS="$STUB_PIDS $!"
  mono "$STUBS_DIR/CatalogService/bin/Debug/net48/CatalogService.exe" 18081 & STUB_PIDS="$STUB_PIDS $!"
  wait_port 18080 && wait_port 18081
}

stop_services() {
  [ -n "${STUB_PIDS:-}" ] && kill $STUB_PIDS 2>/dev/null || true
}
