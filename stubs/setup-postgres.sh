#!/usr/bin/env bash
# Sets up the local PostgreSQL for VP2SQL: starts the server, then role meteo (password meteo),
# database meteo and schema meteo owned by meteo (the code looks tables up with
# TABLE_SCHEMA = the database name). The program reaches it through the "PostgreSQL Unicode"
# ODBC driver on localhost:5432.
set -eu
pg_ctlcluster 15 main start 2>/dev/null || service postgresql start
for i in $(seq 30); do pg_isready -q && break; sleep 1; done
psql() { su postgres -c "psql -qtA -v ON_ERROR_STOP=1 $*"; }
[ "$(psql "-c \"select 1 from pg_roles where rolname='meteo'\"")" = 1 ] ||
  psql "-c \"create role meteo login password 'meteo'\""
[ "$(psql "-c \"select 1 from pg_database where datname='meteo'\"")" = 1 ] ||
  psql "-c \"create database meteo owner meteo\""
psql "-d meteo -c \"create schema if not exists meteo authorization meteo\""
