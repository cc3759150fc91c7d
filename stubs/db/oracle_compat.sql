-- Stand-in for the Oracle server: what the framework's given Oracle SQL needs on PostgreSQL.
CREATE VIEW dual AS SELECT LOCALTIMESTAMP(0) AS sysdate, LOCALTIMESTAMP AS systimestamp;
-- Oracle's bare FF is the fraction in 6 digits (FF6 here).
CREATE FUNCTION public.to_char(timestamp, text) RETURNS text LANGUAGE sql STABLE
  AS $$ SELECT pg_catalog.to_char($1, regexp_replace($2, 'ff(?![0-9])', 'FF6', 'gi')) $$;
CREATE FUNCTION nvl(anycompatible, anycompatible) RETURNS anycompatible LANGUAGE sql IMMUTABLE
  AS $$ SELECT COALESCE($1, $2) $$;
