#!/usr/bin/env bash
# Installs and starts the stand-ins for the maker's Oracle server and the store printer:
# PostgreSQL with db/schema.sql and db/sample.sql, and CUPS with a cups-pdf queue "PDF" as the
# default printer. Run as root. The database, user and password are those that
# src/INI/初期設定.xml names in Xmlオラクル.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
need=()
command -v pg_ctlcluster >/dev/null || need+=(postgresql)
command -v cupsd >/dev/null || need+=(cups)
[ -e /usr/lib/cups/backend/cups-pdf ] || need+=(printer-driver-cups-pdf)
if [ ${#need[@]} -gt 0 ]; then
  apt-get update -q
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q "${need[@]}"
fi

ver=$(ls /etc/postgresql | sort -n | tail -1)
pg_ctlcluster "$ver" main start 2>/dev/null || pg_ctlcluster "$ver" main status >/dev/null
for i in $(seq 30); do su postgres -c "psql -qc 'select 1'" >/dev/null 2>&1 && break; sleep 1; done
su postgres -c "psql -q" <<'SQL'
DO $$ BEGIN
  IF NOT EXISTS (SELECT FROM pg_roles WHERE rolname = 'h0806') THEN CREATE ROLE h0806 LOGIN PASSWORD 'h0806'; END IF;
END $$;
DROP DATABASE IF EXISTS h0806mta;
CREATE DATABASE h0806mta OWNER h0806 ENCODING 'UTF8' TEMPLATE template0;
SQL
PGPASSWORD=h0806 psql -q -v ON_ERROR_STOP=1 -h localhost -U h0806 -d h0806mta -f "$here/db/schema.sql" -f "$here/db/sample.sql"

if ! lpstat -r 2>/dev/null | grep -q 'is running'; then
  (service cups start || /usr/sbin/cupsd) >/dev/null 2>&1
  for i in $(seq 30); do lpstat -r 2>/dev/null | grep -q 'is running' && break; sleep 1; done
fi
ppd=$(ls /usr/share/ppd/cups-pdf/*.ppd 2>/dev/null | head -1)
lpadmin -p PDF -E -v cups-pdf:/ ${ppd:+-P "$ppd"}
lpadmin -d PDF
echo "stand-ins ready: PostgreSQL database h0806mta, CUPS default printer PDF"
