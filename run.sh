#!/usr/bin/env bash
# bash run.sh test          installs what is missing, starts PostgreSQL with the schema, builds and runs the tests
# bash run.sh start [PORT]  the same without the tests, then serves the site on 127.0.0.1:PORT (8080)
set -euo pipefail
cd "$(dirname "$0")"
export PATH="$PWD/stubs:$PATH"
pg=/usr/lib/postgresql/15/bin
data=/tmp/casualty-pgdata
missing=()
command -v mono >/dev/null || missing+=(mono-complete)
[ -x $pg/postgres ] || missing+=(postgresql)
if [ ${#missing[@]} -gt 0 ]; then
  apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q "${missing[@]}"
fi
if [ ! -d $data ]; then
  install -d -o postgres $data
  su postgres -c "$pg/initdb -A trust -D $data" >/dev/null
fi
su postgres -c "$pg/pg_ctl status -D $data" >/dev/null ||
  su postgres -c "$pg/pg_ctl start -w -D $data -l $data/log -o '-h 127.0.0.1 -k /tmp'"
psql="env PGOPTIONS=--client-min-messages=warning psql -h 127.0.0.1 -U postgres -q -v ON_ERROR_STOP=1"
$psql -tAc "SELECT 1 FROM pg_database WHERE datname = 'casualty'" | grep -q 1 || $psql -c "CREATE DATABASE casualty"
$psql -d casualty -f src/Schema.sql
dotnet build -nologo -v q src/App.vbproj
dotnet build -nologo -v q stubs/Host/Host.vbproj
port=${2:-8080}
if [ "${1:-}" = test ]; then
  dotnet build -nologo -v q tests/Tests.vbproj
  port=8089
fi
mono src/bin/Host.exe $port &
host=$!
trap 'kill $host' EXIT
until (echo >/dev/tcp/127.0.0.1/$port) 2>/dev/null; do kill -0 $host; sleep 1; done
if [ "${1:-}" = test ]; then
  SITE="http://127.0.0.1:$port" mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/bin/Tests.dll
else
  wait $host
fi
