#!/usr/bin/env bash
# Stand-ins for what the shop has and this machine lacks, installed and started here:
#  - PostgreSQL in place of the shop's Oracle database: role and database "mt1051" (password
#    mt1051, on localhost, as in src/INI/初期設定.xml) with db/schema.sql loaded once.
#  - CUPS with the cups-pdf virtual printer "PDF" as the default printer in place of the shop
#    printer: a printed job lands as a PDF file in the printing user's ~/PDF folder.
# Also installs Mono (runs the net48 program), Xvfb (a display where there is none) and a
# Japanese font, and xdotool, with which the tests answer a message box of a program they start.
# Running it again is harmless: it installs, creates and loads only what is missing.
set -euo pipefail
here=$(cd "$(dirname "$0")/.." && pwd)
pkgs="mono-complete xvfb xauth postgresql cups cups-client printer-driver-cups-pdf fonts-ipafont-gothic xdotool"
missing=""
for p in $pkgs; do dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"; done
if [ -n "$missing" ]; then
  export DEBIAN_FRONTEND=noninteractive
  apt-get update -q
  apt-get install -y -q $missing
fi

# PostgreSQL
ver=$(ls /usr/lib/postgresql | sort -n | tail -1)
pg_lsclusters -h | grep -q . || pg_createcluster "$ver" main
pg_lsclusters -h | grep -q online || pg_ctlcluster "$ver" main start
for i in $(seq 30); do su postgres -c "psql -qAtc 'select 1'" >/dev/null 2>&1 && break; sleep 1; done
su postgres -c "psql -qAtc \"select 1 from pg_roles where rolname='mt1051'\"" | grep -q 1 ||
  su postgres -c "psql -qc \"create role mt1051 login password 'mt1051'\""
su postgres -c "psql -qAtc \"select 1 from pg_database where datname='mt1051'\"" | grep -q 1 ||
  su postgres -c "createdb -O mt1051 mt1051"
export PGPASSWORD=mt1051
psql -h localhost -U mt1051 -d mt1051 -qAtc "select to_regclass('msgmf')" | grep -q msgmf ||
  psql -h localhost -U mt1051 -d mt1051 -q -v ON_ERROR_STOP=1 -f "$here/db/schema.sql"

# CUPS with the PDF printer
pgrep -x cupsd >/dev/null || cupsd
for i in $(seq 30); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 1; done
lpstat -p PDF >/dev/null 2>&1 ||
  lpadmin -p PDF -E -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
lpadmin -d PDF
