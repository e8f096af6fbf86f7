#!/usr/bin/env bash
# bash run.sh        builds and starts the program, with the stand-ins of stubs/ laid beside it
# bash run.sh test   builds and runs all tests (starts the local PostgreSQL server they use)
# Each installs what it needs from Debian's packages when it is missing.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1

packages="mono-devel libmono-system-windows-forms4.0-cil libmono-system-data4.0-cil xvfb xauth libsqlite3-mod-spatialite"
[ "${1:-}" = test ] && packages="$packages postgresql postgresql-postgis"
missing=$(for p in $packages; do dpkg -s "$p" >/dev/null 2>&1 || echo "$p"; done)
if [ -n "$missing" ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq --no-install-recommends $missing
fi

if [ "${1:-}" != test ]; then
    # The program's own build with the stand-ins' config, in folders of its own.
    dotnet build src -p:AppConfig="$PWD/stubs/StandInProviders.config" -p:IntermediateOutputPath=obj/StandIns/ -p:OutDir=bin/StandIns/
    dotnet build stubs -o src/bin/StandIns
    display=""; [ -z "${DISPLAY:-}" ] && display="xvfb-run -a"
    exec $display mono src/bin/StandIns/dalteTia.exe
fi

# The PostGIS test's server: role, database and table daltetia / daltetia / public.trees.
read -r version cluster _ status _ < <(pg_lsclusters -h | head -n 1)
if [[ "$status" != online* ]]; then
    # A server of an earlier boot can leave its socket lock behind, naming a process id
    # that another process may now hold; with the cluster down, no server owns it.
    rm -f /var/run/postgresql/.s.PGSQL.*.lock
    pg_ctlcluster "$version" "$cluster" start
fi
psql_as_postgres() { PGOPTIONS="-c client_min_messages=warning" runuser -u postgres -- psql -q -v ON_ERROR_STOP=1 "$@"; }
psql_as_postgres -c "DO \$\$ BEGIN IF NOT EXISTS (SELECT FROM pg_roles WHERE rolname = 'daltetia') THEN CREATE ROLE daltetia LOGIN PASSWORD 'daltetia'; END IF; END \$\$;"
psql_as_postgres -tc "SELECT 1 FROM pg_database WHERE datname = 'daltetia'" | grep -q 1 || psql_as_postgres -c "CREATE DATABASE daltetia OWNER daltetia"
psql_as_postgres -d daltetia <<'SQL'
CREATE EXTENSION IF NOT EXISTS postgis;
DROP TABLE IF EXISTS trees;
CREATE TABLE trees (foid text PRIMARY KEY, the_geom geometry(Point, 27700));
INSERT INTO trees SELECT 'T' || g, ST_SetSRID(ST_MakePoint(g, g), 27700) FROM generate_series(1, 3) g;
ALTER TABLE trees OWNER TO daltetia;
SQL

xvfb-run -a dotnet test tests
