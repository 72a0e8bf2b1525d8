-- PostgreSQL side of the SQL Server stand-in: functions, operators and catalog views that stand in
-- for the T-SQL built-ins used by MiteRio's SQL, so that it runs without being rewritten. The
-- stand-in installs them into schema tsql of each database it serves, and its connections search
-- public, then tsql. Raise tsql.compat_version() when this file changes.
DROP SCHEMA IF EXISTS tsql CASCADE;
CREATE SCHEMA tsql;
CREATE FUNCTION tsql.compat_version() RETURNS int LANGUAGE sql IMMUTABLE AS 'SELECT 1';

-- GETDATE(): the time of the statement, as datetime.
CREATE FUNCTION tsql.getdate() RETURNS timestamp(3) LANGUAGE sql STABLE AS 'SELECT statement_timestamp()::timestamp(3)';

-- ISNULL(x, 'literal') becomes COALESCE(x, tsql.dflt(x, 'literal')): the literal converted to the
-- type of x as T-SQL converts it ('' is 1900-01-01 as a datetime and 0 as a number).
CREATE FUNCTION tsql.dflt(anyelement, text) RETURNS anyelement LANGUAGE plpgsql IMMUTABLE AS $$
DECLARE r ALIAS FOR $0;
BEGIN
  IF btrim($2) = '' AND pg_typeof($1) IN ('timestamp'::regtype, 'timestamptz'::regtype, 'date'::regtype) THEN r := '1900-01-01';
  ELSIF btrim($2) = '' AND pg_typeof($1) IN ('smallint'::regtype, 'int'::regtype, 'bigint'::regtype, 'numeric'::regtype, 'real'::regtype, 'float8'::regtype) THEN r := 0;
  ELSE r := $2;
  END IF;
  RETURN r;
END $$;

-- LEN(): characters without the trailing spaces.
CREATE FUNCTION tsql.len(text) RETURNS int LANGUAGE sql IMMUTABLE AS 'SELECT length(rtrim($1))';
CREATE FUNCTION tsql.len(numeric) RETURNS int LANGUAGE sql IMMUTABLE AS 'SELECT length($1::text)';

-- RTRIM/LTRIM of a number give its text, as T-SQL converts it.
CREATE FUNCTION tsql.rtrim(numeric) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1::text';
CREATE FUNCTION tsql.ltrim(numeric) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1::text';

-- ROUND(x, n, f): a non-zero f truncates. ROUND keeps the type of x, a float too; the integer
-- types are listed so that PostgreSQL does not pick the float version for them.
CREATE FUNCTION tsql.round(numeric, int, int) RETURNS numeric LANGUAGE sql IMMUTABLE
  AS 'SELECT CASE WHEN $3 = 0 THEN round($1, $2) ELSE trunc($1, $2) END';
DO $$
DECLARE t text;
BEGIN
  FOREACH t IN ARRAY ARRAY['smallint', 'int', 'bigint', 'double precision'] LOOP
    EXECUTE format('CREATE FUNCTION tsql.round(%s, int) RETURNS %1$s LANGUAGE sql IMMUTABLE AS %L', t, 'SELECT round($1::numeric, $2)::' || t);
    EXECUTE format('CREATE FUNCTION tsql.round(%s, int, int) RETURNS %1$s LANGUAGE sql IMMUTABLE AS %L', t, 'SELECT tsql.round($1::numeric, $2, $3)::' || t);
  END LOOP;
END $$;

-- POWER of integers stays exact (PostgreSQL would compute it as a float).
CREATE FUNCTION tsql.power(int, int) RETURNS numeric LANGUAGE sql IMMUTABLE
  AS 'SELECT CASE WHEN $2 >= 0 THEN round(power($1::numeric, $2::numeric)) ELSE power($1::numeric, $2::numeric) END';

-- CONVERT(varchar, x, style): the translation calls tsql.conv(x, style); a style formats dates only.
CREATE FUNCTION tsql.conv(timestamp, int) RETURNS text LANGUAGE sql IMMUTABLE AS $$
  SELECT CASE $2
    WHEN 111 THEN to_char($1, 'YYYY/MM/DD') WHEN 11 THEN to_char($1, 'YY/MM/DD')
    WHEN 112 THEN to_char($1, 'YYYYMMDD') WHEN 12 THEN to_char($1, 'YYMMDD')
    WHEN 101 THEN to_char($1, 'MM/DD/YYYY') WHEN 102 THEN to_char($1, 'YYYY.MM.DD')
    WHEN 103 THEN to_char($1, 'DD/MM/YYYY') WHEN 23 THEN to_char($1, 'YYYY-MM-DD')
    WHEN 8 THEN to_char($1, 'HH24:MI:SS') WHEN 108 THEN to_char($1, 'HH24:MI:SS')
    WHEN 20 THEN to_char($1, 'YYYY-MM-DD HH24:MI:SS') WHEN 120 THEN to_char($1, 'YYYY-MM-DD HH24:MI:SS')
    WHEN 21 THEN to_char($1, 'YYYY-MM-DD HH24:MI:SS.MS') WHEN 121 THEN to_char($1, 'YYYY-MM-DD HH24:MI:SS.MS')
    ELSE to_char($1, 'Mon ') || lpad(to_char($1, 'FMDD'), 2) || to_char($1, ' YYYY ')
      || lpad(to_char($1, 'FMHH12'), 2) || to_char($1, ':MIAM') END $$;
CREATE FUNCTION tsql.conv(text, int) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1';
CREATE FUNCTION tsql.conv(numeric, int) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1::text';
CREATE FUNCTION tsql.conv(int, int) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1::text';
CREATE FUNCTION tsql.conv(bigint, int) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1::text';
CREATE FUNCTION tsql.conv(smallint, int) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1::text';
CREATE FUNCTION tsql.conv(double precision, int) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1::text';

-- `+` between strings concatenates (NULL stays NULL, as with CONCAT_NULL_YIELDS_NULL).
CREATE OPERATOR tsql.+ (LEFTARG = text, RIGHTARG = text, FUNCTION = pg_catalog.textcat);

-- Text compared with a number is converted to the number, as T-SQL does ('' counts as 0).
CREATE FUNCTION tsql.num(text) RETURNS numeric LANGUAGE sql IMMUTABLE
  AS $$SELECT coalesce(nullif(btrim($1), ''), '0')::numeric$$;
DO $$
DECLARE o text; n text;
BEGIN
  FOREACH o IN ARRAY ARRAY['=', '<>', '<', '>', '<=', '>='] LOOP
    n := CASE o WHEN '=' THEN 'eq' WHEN '<>' THEN 'ne' WHEN '<' THEN 'lt' WHEN '>' THEN 'gt' WHEN '<=' THEN 'le' ELSE 'ge' END;
    EXECUTE format('CREATE FUNCTION tsql.tn_%s(text, numeric) RETURNS boolean LANGUAGE sql IMMUTABLE AS %L', n, 'SELECT tsql.num($1) ' || o || ' $2');
    EXECUTE format('CREATE FUNCTION tsql.nt_%s(numeric, text) RETURNS boolean LANGUAGE sql IMMUTABLE AS %L', n, 'SELECT $1 ' || o || ' tsql.num($2)');
    EXECUTE format('CREATE OPERATOR tsql.%s (LEFTARG = text, RIGHTARG = numeric, FUNCTION = tsql.tn_%s)', o, n);
    EXECUTE format('CREATE OPERATOR tsql.%s (LEFTARG = numeric, RIGHTARG = text, FUNCTION = tsql.nt_%s)', o, n);
  END LOOP;
END $$;

-- A string stored into a datetime column is converted, as T-SQL does (INSERT … SELECT DISTINCT
-- '2026/12/14 10:00:00' would otherwise be text). A cast is not part of schema tsql: made once.
DO $$
BEGIN
  IF NOT EXISTS (SELECT 1 FROM pg_cast WHERE castsource = 'text'::regtype AND casttarget = 'timestamp'::regtype) THEN
    CREATE CAST (text AS timestamp) WITH INOUT AS ASSIGNMENT;
  END IF;
END $$;

-- The old catalog views: user tables (xtype 'U') and views ('V') of the database, and their columns.
CREATE VIEW tsql.sysobjects AS
  SELECT upper(c.relname)::varchar(128) AS name, c.oid::int AS id,
         (CASE c.relkind WHEN 'v' THEN 'V' ELSE 'U' END)::char(2) AS xtype,
         (CASE c.relkind WHEN 'v' THEN 'V' ELSE 'U' END)::char(2) AS type
  FROM pg_class c JOIN pg_namespace s ON s.oid = c.relnamespace
  WHERE s.nspname = 'public' AND c.relkind IN ('r', 'v', 'p');
CREATE VIEW tsql.syscolumns AS
  SELECT upper(a.attname)::varchar(128) AS name, a.attrelid::int AS id, a.attnum::smallint AS colid
  FROM pg_attribute a JOIN tsql.sysobjects o ON o.id = a.attrelid::int
  WHERE a.attnum > 0 AND NOT a.attisdropped;
