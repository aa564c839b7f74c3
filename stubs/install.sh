#!/usr/bin/env bash
# Installs what VP2SQL needs on a fresh Debian machine (as root): Mono with Windows Forms, Xvfb,
# unixODBC with the PostgreSQL driver and PostgreSQL; sets up the meteo database and the ODBC
# driver list that the program reads from the registry.
set -eu
here=$(cd "$(dirname "$0")" && pwd)
export DEBIAN_FRONTEND=noninteractive
apt-get install -y -q mono-complete xvfb xauth x11-utils openbox unixodbc odbc-postgresql postgresql >/dev/null
bash "$here/setup-postgres.sh"
MONO_REGISTRY_PATH=${MONO_REGISTRY_PATH:-$here/registry} bash "$here/odbc-drivers-registry.sh"
