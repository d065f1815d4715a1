#!/usr/bin/env bash
# Installs what the program needs here (Mono, Xvfb, the pl_PL locale, PostgreSQL), starts
# PostgreSQL, the stand-in for Optima's database, and loads optima.sql into the database optima when
# that database is new or when called as `setup.sh reset`.
set -e
cd "$(dirname "$0")"
missing=""
command -v mono >/dev/null || missing="$missing mono-complete"
command -v xvfb-run >/dev/null || missing="$missing xvfb xauth"
command -v pg_ctlcluster >/dev/null || missing="$missing postgresql"
command -v locale-gen >/dev/null || missing="$missing locales"
if [ -n "$missing" ]; then
  apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q $missing
fi
if ! locale -a | grep -qi '^pl_PL.utf-\?8$'; then
  sed -i 's/^# *pl_PL.UTF-8/pl_PL.UTF-8/' /etc/locale.gen && locale-gen >/dev/null
fi
# A server that was just killed can hold its socket's lock for a moment: try the start again,
# and at last once more with its error shown.
for i in $(seq 30); do service postgresql start >/dev/null 2>&1 && break; sleep 1; done
service postgresql start >/dev/null
until pg_isready -q -h localhost; do sleep 1; done
psql_() { su postgres -c "psql -q -v ON_ERROR_STOP=1 $*"; }
if [ -z "$(psql_ -tAc "\"SELECT 1 FROM pg_database WHERE datname = 'optima'\"")" ]; then
  psql_ -c "\"CREATE ROLE optima LOGIN PASSWORD 'optima'\"" 2>/dev/null || true
  psql_ -c "\"CREATE DATABASE optima OWNER optima\""
  set -- reset
fi
if [ "$1" = reset ]; then
  PGPASSWORD=optima PGOPTIONS=--client-min-messages=warning psql -q -v ON_ERROR_STOP=1 -h localhost -U optima -d optima -f optima.sql
fi
