#!/usr/bin/env bash
# Installs Debian's postgresql where it is missing, creates and starts a cluster on
# localhost:5432 (run by the postgres user), creates the role pdv (password pdv) and the
# database pdv, and loads db/schema.sql, db/seed.sql and then each area's db/*.sql (its
# objects and rows, in name order) into it (schema dbo); then the tax bookkeeping system's
# stand-in, the database tributario, from stubs/tributario/tributario.sql (schema public).
# A second run on a running server leaves the data alone unless one of those files
# changed since the last load, or --reload is given.
set -euo pipefail
export PGCLIENTENCODING=UTF8
cd "$(dirname "$0")"
# One run at a time (several test runs may start it together).
exec 9>/tmp/pdv-db-setup.lock; flock 9
SUDO=""; [ "$(id -u)" = 0 ] || SUDO="sudo"
if ! ls /usr/lib/postgresql/*/bin/pg_ctl >/dev/null 2>&1; then
  export DEBIAN_FRONTEND=noninteractive
  $SUDO apt-get update -qq && $SUDO apt-get install -y -qq postgresql >/dev/null
fi
ver=$(ls /usr/lib/postgresql | sort -V | tail -1)
as_pg() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else sudo -u postgres "$@"; fi; }

if ! pg_lsclusters -h | awk -v v="$ver" '$1 == v && $2 == "main"' | grep -q .; then
  $SUDO pg_createcluster "$ver" main --port 5432 >/dev/null
fi
# A test process holds a connection per test until the collector ends it: more than the default 100.
if [ "$(pg_conftool -s "$ver" main show max_connections 2>/dev/null)" != 300 ]; then
  $SUDO pg_conftool "$ver" main set max_connections 300
  $SUDO pg_ctlcluster "$ver" main stop 9>&- 2>/dev/null || true
fi
if ! pg_lsclusters -h | awk -v v="$ver" '$1 == v && $2 == "main" && $4 ~ /online/' | grep -q .; then
  # The server must not inherit the lock (fd 9), or every later run waits on it forever.
  $SUDO pg_ctlcluster "$ver" main start 9>&-
fi
for i in $(seq 1 30); do pg_isready -q -h localhost -p 5432 && break; sleep 1; done
pg_isready -q -h localhost -p 5432

psql_pg() { as_pg psql -X -q -v ON_ERROR_STOP=1 -p 5432 "$@"; }
psql_pg -d postgres -c "DO \$\$ BEGIN
  IF NOT EXISTS (SELECT 1 FROM pg_roles WHERE rolname = 'pdv') THEN CREATE ROLE pdv LOGIN PASSWORD 'pdv'; END IF;
END \$\$;"
if [ -z "$(psql_pg -d postgres -tAc "SELECT 1 FROM pg_database WHERE datname = 'pdv'")" ]; then
  psql_pg -d postgres -c "CREATE DATABASE pdv OWNER pdv ENCODING 'UTF8' TEMPLATE template0"
fi
if [ -z "$(psql_pg -d postgres -tAc "SELECT 1 FROM pg_database WHERE datname = 'tributario'")" ]; then
  psql_pg -d postgres -c "CREATE DATABASE tributario OWNER pdv ENCODING 'UTF8' TEMPLATE template0"
fi
psql_pg -d pdv -c "ALTER DATABASE pdv SET search_path = dbo, public; ALTER DATABASE pdv SET datestyle = 'ISO, DMY'"
# The tax system reads dates as day.month.year ('01.11.2026').
psql_pg -d postgres -c "ALTER DATABASE tributario SET datestyle = 'ISO, DMY'"
# SQL Server's bit takes 0/1 in INSERT and UPDATE, and goes into an int column: let integer go into
# boolean and boolean into integer on assignment, and, as SQL Server (and Firebird) converts
# implicitly, let text go into date, number and flag columns.
for d in pdv tributario; do
psql_pg -d $d -c "UPDATE pg_cast SET castcontext = 'a' WHERE (castsource, casttarget) IN (('integer'::regtype, 'boolean'::regtype), ('boolean'::regtype, 'integer'::regtype))" \
    -c "DO \$\$ DECLARE s text; t text; BEGIN
  FOREACH s IN ARRAY ARRAY['text', 'character varying', 'character'] LOOP
    FOREACH t IN ARRAY ARRAY['timestamp without time zone', 'numeric', 'integer', 'boolean'] LOOP
      IF NOT EXISTS (SELECT 1 FROM pg_cast WHERE castsource = s::regtype AND casttarget = t::regtype) THEN
        EXECUTE format('CREATE CAST (%s AS %s) WITH INOUT AS ASSIGNMENT', s, t);
      END IF;
    END LOOP;
  END LOOP; END \$\$;"
done

files="schema.sql seed.sql $(ls *.sql | { grep -vx 'schema.sql\|seed.sql' || true; } | sort | tr '\n' ' ')"
sum=$(cat $files | md5sum | cut -d' ' -f1)
loaded=$(PGPASSWORD=pdv psql -X -h localhost -p 5432 -U pdv -d pdv -tAc \
  "SELECT obj_description(oid, 'pg_namespace') FROM pg_namespace WHERE nspname = 'dbo'" 2>/dev/null || true)
if [ "${1:-}" = "--reload" ] || [ "$loaded" != "$sum" ]; then
  { echo "SET client_min_messages = warning; DROP SCHEMA IF EXISTS dbo CASCADE; CREATE SCHEMA dbo; SET search_path = dbo, public;"
    cat $files
    echo "COMMENT ON SCHEMA dbo IS '$sum';"
  } | PGPASSWORD=pdv psql -X -q -v ON_ERROR_STOP=1 -h localhost -p 5432 -U pdv -d pdv --single-transaction >/dev/null
  echo "db/setup.sh: database pdv loaded on localhost:5432"
else
  echo "db/setup.sh: database pdv up on localhost:5432 (schema unchanged)"
fi

trib=../stubs/tributario/tributario.sql
tsum=$(md5sum < $trib | cut -d' ' -f1)
tloaded=$(PGPASSWORD=pdv psql -X -h localhost -p 5432 -U pdv -d tributario -tAc \
  "SELECT obj_description(oid, 'pg_namespace') FROM pg_namespace WHERE nspname = 'public'" 2>/dev/null || true)
if [ "${1:-}" = "--reload" ] || [ "$tloaded" != "$tsum" ]; then
  { echo "SET client_min_messages = warning; DROP SCHEMA IF EXISTS public CASCADE; CREATE SCHEMA public;"
    cat $trib
    echo "COMMENT ON SCHEMA public IS '$tsum';"
  } | PGPASSWORD=pdv psql -X -q -v ON_ERROR_STOP=1 -h localhost -p 5432 -U pdv -d tributario --single-transaction >/dev/null
  echo "db/setup.sh: database tributario loaded on localhost:5432"
fi
