#!/usr/bin/env bash
# Installs what a clean Debian machine lacks for GXSelector (Mono, Xvfb, PostgreSQL, unixODBC and
# its PostgreSQL driver), starts PostgreSQL on this machine and creates the sample lookup database:
# user gxuser (password gxpass), database gxselector, table codes. Running it again does no harm.
# The DSN is gxselector in db/odbc.ini: export ODBCINI=<this folder>/odbc.ini.
set -euo pipefail
need=""
for p in mono-devel xvfb xauth unixodbc odbc-postgresql postgresql; do
    dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null
fi
service postgresql start >/dev/null
psql() { runuser -u postgres -- psql -q -v ON_ERROR_STOP=1 "$@"; }
for i in $(seq 30); do psql -c "SELECT 1" >/dev/null 2>&1 && break; sleep 1; done
psql <<'SQL'
DO $$BEGIN
    IF NOT EXISTS (SELECT FROM pg_roles WHERE rolname = 'gxuser') THEN
        CREATE ROLE gxuser LOGIN PASSWORD 'gxpass';
    END IF;
END$$;
SQL
[ "$(psql -tAc "SELECT 1 FROM pg_database WHERE datname = 'gxselector'")" = 1 ] ||
    runuser -u postgres -- createdb gxselector
psql -d gxselector <<'SQL'
SET client_min_messages = warning;
CREATE TABLE IF NOT EXISTS codes (code varchar(10) PRIMARY KEY, descr varchar(60));
INSERT INTO codes VALUES ('A01', 'Apples'), ('B02', 'Bananas'), ('C03', 'Cherries'), ('D04', NULL)
    ON CONFLICT DO NOTHING;
GRANT SELECT ON codes TO gxuser;
SQL
