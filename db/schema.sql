-- The eLeave database for PostgreSQL 15. Dropped and made anew on every load.
DROP SCHEMA IF EXISTS public CASCADE;
DROP SCHEMA IF EXISTS hr CASCADE;
CREATE SCHEMA public AUTHORIZATION :owner;
CREATE SCHEMA hr AUTHORIZATION :owner;
SET ROLE :owner;
CREATE FUNCTION echo_text(p text) RETURNS TABLE ("Value" text, "Number" int, "Flag" boolean, "Day" date, "Ratio" numeric) LANGUAGE sql AS $$ SELECT p, 42, true, DATE '2026-12-15', 1.5 $$;
CREATE TABLE t (id serial, v text);
CREATE FUNCTION sp_t_insert(pv text, OUT "pErrMsg" text) LANGUAGE plpgsql AS $$ BEGIN INSERT INTO t(v) VALUES (pv); "pErrMsg" := 'ok ' || pv; END $$;
