#!/bin/bash
# Builds everything, loads a fresh lab_ame and runs the tests (MariaDB and Xvfb started when not running).
set -eo pipefail
cd "$(dirname "$0")/.."
if ! mysql -uroot -h127.0.0.1 -e "SELECT 1" >/dev/null 2>&1; then
  (service mariadb start || service mysql start) >/dev/null
  for i in $(seq 30); do mysqladmin -uroot ping >/dev/null 2>&1 && break; sleep 1; done
  mysql -uroot -e "ALTER USER root@localhost IDENTIFIED VIA mysql_native_password USING PASSWORD(''); FLUSH PRIVILEGES;" 2>/dev/null || true
fi
if ! xdpyinfo -display :99 >/dev/null 2>&1; then
  (Xvfb :99 -screen 0 1600x1000x24 >/dev/null 2>&1 &)
  sleep 2
fi
mysql -uroot -h127.0.0.1 < src/lab_ame.sql
dotnet build SYSMAIN/SYSMAIN.vbproj -nologo -v q
dotnet build example/Example.vbproj -nologo -v q
dotnet build tests/CustomClass.Tests/CustomClass.Tests.vbproj -nologo -v q
cd tests/CustomClass.Tests/bin/Debug/net48
MONO_IOMAP=all DISPLAY=:99 mono xunit.console.exe CustomClass.Tests.dll -noappdomain | tee /tmp/xunit.out
