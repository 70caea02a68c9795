#!/usr/bin/env bash
# Builds stubs, lib, the program and the tests, then runs the tests under Mono (headless under Xvfb).
# Last line: "N passed, N failed". Exit code non-zero on any failure.
set -uo pipefail
cd "$(dirname "$0")"
dotnet build tests/GaltaRio.Tests/GaltaRio.Tests.vbproj -nologo -v q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
# PostgreSQL for the server-connection test: a private server (socket only, in its own folder) holding the sample database.
pgbin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)
pgdir=$(mktemp -d /tmp/galtario-pg.XXXXXX) && chown postgres "$pgdir"
export PGHOST=$pgdir PGPORT=5432 PGUSER=postgres PGDATABASE=galtario_sample
su postgres -c "$pgbin/initdb -D $pgdir/data -A trust -U postgres -E UTF8 && $pgbin/pg_ctl -D $pgdir/data -o \"-k $pgdir -c listen_addresses=''\" -l $pgdir/log -w start" >/dev/null || { echo "0 passed, 1 failed"; exit 1; }
# The program's portable copy (<temp>/GaltaRio) and the tests' files go to a temp folder of this run only.
export TMPDIR=$(mktemp -d /tmp/galtario-run.XXXXXX)
trap 'su postgres -c "$pgbin/pg_ctl -D $pgdir/data -m fast stop" >/dev/null; rm -rf "$pgdir" "$TMPDIR"' EXIT
createdb "$PGDATABASE" && sed -e '/^PRAGMA/d' -e '/^CREATE TABLE/{s/ DOUBLE/ DOUBLE PRECISION/g;s/ DATETIME/ TIMESTAMP/g;s/ BLOB/ BYTEA/g}' -e "s/X'\([0-9A-F]*\)'/'\\\\x\1'/g" src/Adaptation/Data/sample.sql | psql -q -v ON_ERROR_STOP=1 >/dev/null || { echo "0 passed, 1 failed"; exit 1; }
export MONO_IOMAP=all FONTCONFIG_FILE="$PWD/fonts.conf"
timeout 3600 xvfb-run -a -s "-screen 0 1280x1024x24" mono tests/GaltaRio.Tests/bin/xunit.console.exe tests/GaltaRio.Tests/bin/GaltaRio.Tests.dll -xml tests/GaltaRio.Tests/bin/results.xml -noshadow -noappdomain "$@"
python3 - tests/GaltaRio.Tests/bin/results.xml <<'PY'
import sys, xml.etree.ElementTree as ET
try:
    r = ET.parse(sys.argv[1]).getroot()
    a = [x for x in r.iter('assembly')]
    p = sum(int(x.get('passed', 0)) for x in a); f = sum(int(x.get('failed', 0)) + int(x.get('errors', 0)) for x in a)
except Exception:
    p, f = 0, 1
print(f"{p} passed, {f} failed")
sys.exit(1 if f or not p else 0)
PY
