#!/usr/bin/env bash
# Stand-in for the desktop database behind the ODBC DSN ZalleviaMES (011_MES4, 001_CalculateWorkingtime):
# starts MariaDB (own data directory under run/accessdb, loopback only) and the AccessDb relay in front of it,
# loads 011_MES4/src/Database/schema.sql and seed.sql into a new database, and writes the DSN ZalleviaMES
# (run/accessdb/odbc.ini, odbcinst.ini). Idempotent; waits until both answer.
#   stubs/AccessDb/start.sh [--reset]      (--reset: drop the database and load schema and seed again)
# Then: source run/accessdb/env.sh   (exports ODBCINI and ODBCSYSINI; the script prints the same lines)
set -euo pipefail
REPO=$(cd -P "$(dirname "$0")/../.." && pwd)
RUN="$REPO/run/accessdb"
DB_PORT=${ACCESSDB_DB_PORT:-23061}
RELAY_PORT=${ACCESSDB_PORT:-23062}
SOCK="$RUN/mariadb.sock"
DRIVER=$(ls /usr/lib/*/odbc/libmaodbc.so 2>/dev/null | head -1)
mkdir -p "$RUN"
exec 9>"$RUN/start.lock"
flock 9

listening() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }
wait_for() { for _ in $(seq 1 60); do "$@" && return 0; sleep 0.5; done; echo "start.sh: timed out: $*" >&2; return 1; }
sql() { mariadb --no-defaults --socket="$SOCK" -uroot "$@"; }

# SIMULTANEOUS_ASSIGNMENT: every assignment of UPDATE ... SET reads the old values, as in the original engine.
cat > "$RUN/my.cnf" <<EOF
[mysqld]
user=$(id -un)
datadir=$RUN/data
socket=$SOCK
pid-file=$RUN/mariadb.pid
log-error=$RUN/mariadb.log
port=$DB_PORT
bind-address=127.0.0.1
skip-name-resolve
lower_case_table_names=1
sql_mode=STRICT_TRANS_TABLES,NO_BACKSLASH_ESCAPES,NO_ENGINE_SUBSTITUTION,SIMULTANEOUS_ASSIGNMENT
character-set-server=utf8mb4
EOF
if [ ! -d "$RUN/data/mysql" ]; then
  mariadb-install-db --defaults-file="$RUN/my.cnf" --auth-root-authentication-method=socket --skip-test-db > "$RUN/install.log" 2>&1
fi
if ! mariadb-admin --no-defaults --socket="$SOCK" -uroot ping >/dev/null 2>&1; then
  setsid nohup mariadbd --defaults-file="$RUN/my.cnf" > /dev/null 2>&1 9>&- < /dev/null &
  wait_for mariadb-admin --no-defaults --socket="$SOCK" -uroot ping >/dev/null 2>&1
fi

if [ "${1:-}" = "--reset" ]; then sql -e "DROP DATABASE IF EXISTS mes4"; fi
if [ -z "$(sql -N -e "SHOW DATABASES LIKE 'mes4'")" ]; then
  sql -e "CREATE DATABASE mes4 CHARACTER SET utf8mb4;
    CREATE USER IF NOT EXISTS 'mes4'@'127.0.0.1'; GRANT ALL ON mes4.* TO 'mes4'@'127.0.0.1';"
  if ! { sql mes4 < "$REPO/011_MES4/src/Database/schema.sql" && sql mes4 < "$REPO/011_MES4/src/Database/seed.sql"; }; then
    sql -e "DROP DATABASE mes4"
    exit 1
  fi
fi

cat > "$RUN/odbcinst.ini" <<EOF
[MariaDB Unicode]
Driver=$DRIVER
EOF
cat > "$RUN/odbc.ini" <<EOF
[ZalleviaMES]
Driver=MariaDB Unicode
Description=MES4 database stand-in (AccessDb relay to MariaDB)
Server=127.0.0.1
Port=$RELAY_PORT
Database=mes4
User=mes4
Password=
CharSet=utf8mb4
EOF
printf 'export ODBCSYSINI=%q\nexport ODBCINI=%q\n' "$RUN" "$RUN/odbc.ini" > "$RUN/env.sh"

if ! listening "$RELAY_PORT"; then
  EXE=$(ls -t "$REPO"/stubs/AccessDb/bin/*/net48/AccessDb.exe 2>/dev/null | head -1 || true)
  if [ -z "$EXE" ]; then
    dotnet build "$REPO/stubs/AccessDb/AccessDb.csproj" -nologo -v q > "$RUN/build.log" 2>&1
    EXE=$(ls -t "$REPO"/stubs/AccessDb/bin/*/net48/AccessDb.exe | head -1)
  fi
  setsid nohup mono "$EXE" "$RELAY_PORT" "$DB_PORT" \
    "Driver=$DRIVER;Server=127.0.0.1;Port=$DB_PORT;Database=mes4;User=mes4;Password=" \
    ${ACCESSDB_VERBOSE:+-v} > "$RUN/relay.log" 2>&1 9>&- < /dev/null &
  wait_for listening "$RELAY_PORT"
fi
cat "$RUN/env.sh"
