#!/usr/bin/env bash
# Stand-in for the Windows registry key HKLM\SOFTWARE\ODBC\ODBCINST.INI\ODBC Drivers that
# ParamDB.Drivers reads: writes Mono's registry file for that key from the drivers unixODBC has
# installed (odbcinst -q -d). Mono reads it from $MONO_REGISTRY_PATH (default below).
set -eu
reg=${MONO_REGISTRY_PATH:-$(cd "$(dirname "$0")" && pwd)/registry}
dir="$reg/LocalMachine/software/odbc/odbcinst.ini/odbc drivers"
mkdir -p "$dir"
{
  echo "<values>"
  odbcinst -q -d | sed -n 's/^\[\(.*\)\]$/<value name="\1"\ntype="string">Installed<\/value>/p'
  echo "</values>"
} > "$dir/values.xml"
