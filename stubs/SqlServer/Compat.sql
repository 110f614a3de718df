-- SQL Server stand-in: T-SQL functions and operators as PostgreSQL ones, loaded into every database
-- so that batches need little rewriting (see TSqlRewriter.vb).
CREATE EXTENSION IF NOT EXISTS citext;
-- 'a' + 'b' concatenates strings
CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat);
-- a number compared with a string compares with the string converted to a number
CREATE FUNCTION int4_eq_varchar(a integer, b varchar) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT a = b::integer';
CREATE OPERATOR = (LEFTARG = integer, RIGHTARG = varchar, FUNCTION = int4_eq_varchar);
CREATE FUNCTION getdate() RETURNS timestamp LANGUAGE sql AS 'SELECT localtimestamp';
CREATE FUNCTION getutcdate() RETURNS timestamp LANGUAGE sql AS $$SELECT now() AT TIME ZONE 'UTC'$$;
CREATE FUNCTION newid() RETURNS uuid LANGUAGE sql AS 'SELECT gen_random_uuid()';
CREATE FUNCTION len(s text) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT length(rtrim(s))';
CREATE FUNCTION replicate(s text, n double precision) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT repeat(s, n::integer)';
CREATE FUNCTION right(s text, n double precision) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT pg_catalog.right(s, n::integer)';
CREATE FUNCTION left(s text, n double precision) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT pg_catalog.left(s, n::integer)';
CREATE FUNCTION charindex(f text, s text) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT strpos(s, f)';
CREATE FUNCTION isnumeric(s text) RETURNS integer LANGUAGE sql IMMUTABLE AS $$SELECT CASE WHEN s ~ '^\s*[-+]?(\d+\.?\d*|\.\d+)\s*$' THEN 1 ELSE 0 END$$;
CREATE FUNCTION year(d timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT extract(year FROM d)::integer';
CREATE FUNCTION month(d timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT extract(month FROM d)::integer';
CREATE FUNCTION day(d timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT extract(day FROM d)::integer';
-- the last identity value of this session, or NULL when none was made
CREATE FUNCTION scope_identity() RETURNS numeric LANGUAGE plpgsql AS
$$BEGIN RETURN lastval(); EXCEPTION WHEN object_not_in_prerequisite_state THEN RETURN NULL; END$$;
-- T-SQL date parts and their abbreviations
CREATE FUNCTION datepart_unit(part text) RETURNS text LANGUAGE sql IMMUTABLE AS $$
SELECT CASE lower(part) WHEN 'yy' THEN 'year' WHEN 'yyyy' THEN 'year' WHEN 'qq' THEN 'quarter' WHEN 'q' THEN 'quarter'
  WHEN 'mm' THEN 'month' WHEN 'm' THEN 'month' WHEN 'dy' THEN 'doy' WHEN 'y' THEN 'doy' WHEN 'dayofyear' THEN 'doy'
  WHEN 'dd' THEN 'day' WHEN 'd' THEN 'day' WHEN 'wk' THEN 'week' WHEN 'ww' THEN 'week' WHEN 'dw' THEN 'dow' WHEN 'weekday' THEN 'dow'
  WHEN 'hh' THEN 'hour' WHEN 'mi' THEN 'minute' WHEN 'n' THEN 'minute' WHEN 'ss' THEN 'second' WHEN 's' THEN 'second'
  WHEN 'ms' THEN 'millisecond' ELSE lower(part) END$$;
CREATE FUNCTION dateadd(part text, n double precision, d timestamp) RETURNS timestamp LANGUAGE sql IMMUTABLE AS $$
SELECT CASE datepart_unit(part) WHEN 'quarter' THEN d + make_interval(months => 3 * n::integer)
  WHEN 'doy' THEN d + make_interval(days => n::integer) WHEN 'dow' THEN d + make_interval(days => n::integer)
  WHEN 'week' THEN d + make_interval(days => 7 * n::integer) WHEN 'millisecond' THEN d + n * interval '1 millisecond'
  ELSE d + n::integer * ('1 ' || datepart_unit(part))::interval END$$;
CREATE FUNCTION datediff(part text, a timestamp, b timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$
SELECT CASE datepart_unit(part)
  WHEN 'year' THEN extract(year FROM b) - extract(year FROM a)
  WHEN 'quarter' THEN (extract(year FROM b) - extract(year FROM a)) * 4 + extract(quarter FROM b) - extract(quarter FROM a)
  WHEN 'month' THEN (extract(year FROM b) - extract(year FROM a)) * 12 + extract(month FROM b) - extract(month FROM a)
  WHEN 'week' THEN (b::date - extract(dow FROM b)::integer - (a::date - extract(dow FROM a)::integer)) / 7
  WHEN 'hour' THEN floor(extract(epoch FROM date_trunc('hour', b) - date_trunc('hour', a)) / 3600)
  WHEN 'minute' THEN floor(extract(epoch FROM date_trunc('minute', b) - date_trunc('minute', a)) / 60)
  WHEN 'second' THEN floor(extract(epoch FROM date_trunc('second', b) - date_trunc('second', a)))
  WHEN 'millisecond' THEN floor(extract(epoch FROM b - a) * 1000)
  ELSE b::date - a::date END::integer$$;
CREATE FUNCTION datepart(part text, d timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$
SELECT CASE datepart_unit(part) WHEN 'dow' THEN extract(dow FROM d)::integer + 1 ELSE date_part(datepart_unit(part), d)::integer END$$;
-- sys.objects: the catalog's user tables ('U') and views ('V') by name
CREATE SCHEMA sys;
CREATE VIEW sys.objects AS SELECT c.relname::text AS name, CASE c.relkind WHEN 'v' THEN 'V' ELSE 'U' END AS type
  FROM pg_class c WHERE c.relnamespace = 'public'::regnamespace AND c.relkind IN ('r', 'v');
-- a uniqueidentifier compared with a string: SQL Server converts the string to uniqueidentifier
CREATE FUNCTION uuid_eq_citext(a uuid, b citext) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT a = b::text::uuid';
CREATE FUNCTION citext_eq_uuid(a citext, b uuid) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT a::text::uuid = b';
CREATE OPERATOR = (LEFTARG = uuid, RIGHTARG = citext, FUNCTION = uuid_eq_citext);
CREATE OPERATOR = (LEFTARG = citext, RIGHTARG = uuid, FUNCTION = citext_eq_uuid);
