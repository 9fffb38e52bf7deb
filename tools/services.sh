#!/bin/bash
# Starts what SK3004 needs on this machine (run as root): PostgreSQL, standing in for the shop's
# database server, with the role and databases sk3004 (schema, messages and a small sample loaded
# when it is made) and sk3004_test; and CUPS with a cups-pdf printer queue PDF as the default printer.
set -e
top=$(cd "$(dirname "$0")/.." && pwd)
pg() { su postgres -c "psql -qtAX -c \"$1\""; }

ver=$(ls /etc/postgresql | sort -n | tail -1)
pg_ctlcluster "$ver" main status >/dev/null 2>&1 || pg_ctlcluster "$ver" main start
[ "$(pg "SELECT 1 FROM pg_roles WHERE rolname='sk3004'")" = 1 ] ||
  pg "CREATE ROLE sk3004 LOGIN PASSWORD 'sk3004'"
for db in sk3004 sk3004_test; do
  if [ "$(pg "SELECT 1 FROM pg_database WHERE datname='$db'")" != 1 ]; then
    pg "CREATE DATABASE $db OWNER sk3004"
    if [ "$db" = sk3004 ]; then
      for f in schema sample; do
        PGPASSWORD=sk3004 psql -qX -h localhost -U sk3004 -d sk3004 -v ON_ERROR_STOP=1 -f "$top/db/$f.sql" >/dev/null
      done
    fi
  fi
done

pgrep -x cupsd >/dev/null || /usr/sbin/cupsd
until lpstat -r >/dev/null 2>&1; do sleep 0.5; done
lpstat -p PDF >/dev/null 2>&1 ||
  lpadmin -p PDF -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E 2>/dev/null
lpstat -d 2>/dev/null | grep -q ': PDF$' || lpadmin -d PDF
