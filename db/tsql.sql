-- What the given SQL Server / Access SQL needs and PostgreSQL can define, in every database (README, "Database").
CREATE OR REPLACE FUNCTION g7_textcat(a text, b text) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT a || b';
DO $$ BEGIN
  CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = g7_textcat);
EXCEPTION WHEN duplicate_function THEN NULL; END $$;
-- GBasic: the SQL Server / Access functions that the given SQL calls.
CREATE OR REPLACE FUNCTION iif(c boolean, a anyelement, b anyelement) RETURNS anyelement LANGUAGE sql IMMUTABLE AS 'SELECT CASE WHEN c THEN a ELSE b END';
CREATE OR REPLACE FUNCTION iif(c boolean, a text, b text) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT CASE WHEN c THEN a ELSE b END';
CREATE OR REPLACE FUNCTION isnull(a anyelement, b anyelement) RETURNS anyelement LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE(a, b)';
CREATE OR REPLACE FUNCTION cstr(a anyelement) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT a::text';
CREATE OR REPLACE FUNCTION len(a text) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT length(rtrim(a))';
