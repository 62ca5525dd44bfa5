#!/usr/bin/env bash
# Oracle のスタンドイン：このマシンに PostgreSQL を起動し（応答があれば起動しない）、
# ORCL / SCOTT(TIGER) / EMP と、conOracle の SQL が読む Oracle のデータ辞書を用意する。
set -euo pipefail
port=${PGPORT:-5432}
data=${ZENVAVEX_PGDATA:-/var/lib/postgresql/zenvavex}
bin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -n 1)
sock=/var/run/postgresql
mkdir -p "$sock" && chown postgres "$sock"
if ! "$bin/pg_isready" -q -h localhost -p "$port"; then
  rm -f "$data/postmaster.pid" "$sock/.s.PGSQL.$port.lock"   # 応答しないサーバーの古い PID・ロックファイル
  for try in 1 2; do
    if [ ! -s "$data/PG_VERSION" ]; then
      mkdir -p "$data" && chown postgres "$data"
      runuser -u postgres -- "$bin/initdb" -D "$data" -A peer --auth-host=scram-sha-256 >/dev/null
    fi
    runuser -u postgres -- "$bin/pg_ctl" -D "$data" -l "$data/server.log" -o "-p $port -k $sock" -w start >/dev/null && break
    tail -n 20 "$data/server.log" >&2
    [ "$try" = 1 ] || exit 1
    rm -rf "$data"   # 前のマシンから壊れて残ったデータは作り直す
  done
fi
sql() { PGOPTIONS="-c client_min_messages=warning" runuser -u postgres -- psql -h "$sock" -p "$port" -X -q -v ON_ERROR_STOP=1 "$@"; }

# データ辞書：PostgreSQL のカタログから、システムのスキーマを除き、名前を大文字で見せる
dictionary="
CREATE SCHEMA IF NOT EXISTS sys;
CREATE OR REPLACE VIEW sys.dual AS SELECT localtimestamp(0) AS sysdate;
CREATE OR REPLACE VIEW sys.dba_objects AS
  SELECT upper(n.nspname) AS owner, upper(c.relname) AS object_name,
         CASE c.relkind WHEN 'v' THEN 'VIEW' ELSE 'TABLE' END AS object_type, c.oid AS obj
  FROM pg_class c JOIN pg_namespace n ON n.oid = c.relnamespace
  WHERE c.relkind IN ('r', 'p', 'v') AND n.nspname NOT IN ('sys', 'information_schema')
    AND n.nspname !~ '^pg_';
CREATE OR REPLACE VIEW sys.all_objects AS
  SELECT * FROM sys.dba_objects WHERE has_table_privilege(obj, 'SELECT');
CREATE OR REPLACE VIEW sys.user_objects AS
  SELECT * FROM sys.dba_objects WHERE owner = upper(current_user);
CREATE OR REPLACE VIEW sys.dba_tab_columns AS
  SELECT o.owner, o.object_name AS table_name, upper(a.attname) AS column_name, a.attnum AS column_id, o.obj
  FROM sys.dba_objects o JOIN pg_attribute a ON a.attrelid = o.obj AND a.attnum > 0 AND NOT a.attisdropped;
CREATE OR REPLACE VIEW sys.all_tab_columns AS
  SELECT * FROM sys.dba_tab_columns WHERE has_table_privilege(obj, 'SELECT');
CREATE OR REPLACE VIEW sys.user_tab_columns AS
  SELECT * FROM sys.dba_tab_columns WHERE owner = upper(current_user);
"
for scope in dba all user; do
  dictionary+="CREATE OR REPLACE VIEW sys.${scope}_tables AS
    SELECT owner, object_name AS table_name, obj FROM sys.${scope}_objects WHERE object_type = 'TABLE';"
done
dictionary+="GRANT USAGE ON SCHEMA sys TO PUBLIC; GRANT SELECT ON ALL TABLES IN SCHEMA sys TO PUBLIC;"

sql -d postgres -c "ALTER ROLE ALL SET search_path = \"\$user\", public, sys"
sql -d postgres -tAc "SELECT 1 FROM pg_roles WHERE rolname = 'scott'" | grep -q 1 ||
  sql -d postgres -c "CREATE ROLE scott LOGIN PASSWORD 'TIGER'"
sql -d template1 -c "$dictionary"
sql -d postgres -tAc "SELECT 1 FROM pg_database WHERE datname = 'orcl'" | grep -q 1 || {
  sql -d postgres -c "CREATE DATABASE orcl"
  sql -d orcl -c "
    CREATE SCHEMA scott AUTHORIZATION scott;
    SET ROLE scott;
    CREATE TABLE emp (empno integer PRIMARY KEY, ename varchar(10), job varchar(9), sal numeric(7,2), deptno integer);
    INSERT INTO emp VALUES (7369, 'SMITH', 'CLERK', 800, 20), (7499, 'ALLEN', 'SALESMAN', 1600, 30),
      (7566, 'JONES', 'MANAGER', 2975, 20), (7839, 'KING', 'PRESIDENT', 5000, 10);
    CREATE VIEW emp_v AS SELECT empno, ename, deptno FROM emp;"
}
for db in $(sql -d postgres -tAc "SELECT datname FROM pg_database WHERE datallowconn AND datname <> 'template1'"); do
  sql -d "$db" -c "$dictionary"
done
