#!/usr/bin/env bash
# Sets up this machine for MT2142 and then runs the tests (`bash mt2142.sh test`) or starts the
# program (`bash mt2142.sh start [period]`). Installs what is missing from Debian's packages,
# starts PostgreSQL, makes the role and database, loads db/schema.sql and builds.
set -euo pipefail
cd "$(dirname "$0")"
export LANG=ja_JP.UTF-8 MONO_IOMAP=all
mode=${1:-test}; shift || true

pkgs=""
command -v mono >/dev/null || pkgs="$pkgs mono-complete"
command -v xvfb-run >/dev/null || pkgs="$pkgs xvfb"
command -v xauth >/dev/null || pkgs="$pkgs xauth"
[ -n "$(find /usr/share/fonts -name ipag.ttf 2>/dev/null)" ] || pkgs="$pkgs fonts-ipafont-gothic"
ls /usr/lib/postgresql/*/bin/postgres >/dev/null 2>&1 || pkgs="$pkgs postgresql"
[ "$mode" != test ] || command -v pdftotext >/dev/null || pkgs="$pkgs poppler-utils"
if [ -n "$pkgs" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $pkgs >/dev/null
fi

# 止まったままのサーバーが残したソケットのロックは、その PID が別のプロセスに使われていると起動を妨げる
pg_lsclusters -h | grep -q online || rm -f /var/run/postgresql/.s.PGSQL.*.lock
service postgresql start >/dev/null
until su postgres -c "psql -qAtc 'select 1'" >/dev/null 2>&1; do sleep 1; done
su postgres -c "psql -qAtc \"select 1 from pg_roles where rolname='mt2142'\"" | grep -q 1 ||
  su postgres -c "psql -qc \"CREATE ROLE mt2142 LOGIN PASSWORD 'mt2142'\""
su postgres -c "psql -qAtc \"select 1 from pg_database where datname='mt2142'\"" | grep -q 1 ||
  su postgres -c "createdb -O mt2142 mt2142"
PGPASSWORD=mt2142 psql -h localhost -U mt2142 -d mt2142 -q -v ON_ERROR_STOP=1 -f db/schema.sql

# 印刷スプール（プリンターの代わり）
export MT2142_SPOOL=${MT2142_SPOOL:-$PWD/spool}

if [ "$mode" = test ]; then
  dotnet build tests/MT2142.Tests.vbproj -nologo -v q
  out=tests/bin/Debug/net48
  packages=$(dotnet nuget locals global-packages --list | sed 's/^[^:]*: *//')
  cp -r "$packages/xunit.runner.console/2.9.3/tools/net472/." "$out/"
  cd "$out" && timeout 1800 xvfb-run -a mono xunit.console.exe MT2142.Tests.dll -parallel none
else
  dotnet build src/MT2142.vbproj -nologo -v q
  cd src/bin/Debug/net48
  if [ -n "${DISPLAY:-}" ]; then mono MT2142.exe "$@"; else xvfb-run -a mono MT2142.exe "$@"; fi
fi
