-- STAND-IN for SQL Server: what T-SQL has, the project's SQL uses and PostgreSQL lacks.
-- Run as superuser in each database that the stand-in serves (psql -v owner=LOGIN).
CREATE SCHEMA dbo AUTHORIZATION :"owner";
SELECT format('ALTER DATABASE %I SET search_path = dbo, public', current_database()) \gexec
-- ISNULL(a, b)
CREATE FUNCTION public.isnull(anycompatible, anycompatible) RETURNS anycompatible
  LANGUAGE sql IMMUTABLE AS 'SELECT coalesce($1, $2)';
-- + between texts
CREATE OPERATOR public.+ (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat);
-- sysobjects and object_id, as init_dt asks whether a table exists
CREATE VIEW dbo.sysobjects AS
  SELECT c.oid::bigint AS id, c.relname::text AS name,
         CASE c.relkind WHEN 'r' THEN 'U' WHEN 'v' THEN 'V' ELSE '' END AS xtype
  FROM pg_class c;
GRANT SELECT ON dbo.sysobjects TO PUBLIC;
CREATE FUNCTION public.object_id(text) RETURNS bigint
  LANGUAGE sql STABLE AS 'SELECT to_regclass($1)::oid::bigint';
-- SET bitcolumn = 1
UPDATE pg_cast SET castcontext = 'a'
  WHERE castsource = 'int4'::regtype AND casttarget = 'bit'::regtype;
