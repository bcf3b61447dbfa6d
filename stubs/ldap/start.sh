#!/usr/bin/env bash
# STAND-IN: starts Debian's slapd as the directory stand-in on 127.0.0.1:389, with a fresh
# database loaded from the LDIF given (default: the sample accounts in cuentas.ldif).
set -e
dir=$(cd "$(dirname "$0")" && pwd)
ldif=${1:-$dir/cuentas.ldif}
run=$(mktemp -d)
sed -e "s|@DIR@|$dir|g" -e "s|@RUN@|$run|g" "$dir/slapd.conf" > "$run/slapd.conf"
pkill -x slapd 2>/dev/null && sleep 1 || true
slapadd -q -f "$run/slapd.conf" -l "$ldif"
slapd -f "$run/slapd.conf" -h "ldap://127.0.0.1:389/"
