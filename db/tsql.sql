-- What the given SQL Server / Access SQL needs and PostgreSQL can define, in every database (README, "Database").
CREATE OR REPLACE FUNCTION g7_textcat(a text, b text) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT a || b';
DO $$ BEGIN
  CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = g7_textcat);
EXCEPTION WHEN duplicate_function THEN NULL; END $$;
-- Access's & joins texts, and a number as its text (030's ticket view builds its ids of codes and usage).
CREATE OR REPLACE FUNCTION g7_textcat(a text, b integer) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT a || b';
DO $$ BEGIN
  CREATE OPERATOR & (LEFTARG = text, RIGHTARG = text, FUNCTION = g7_textcat);
EXCEPTION WHEN duplicate_function THEN NULL; END $$;
DO $$ BEGIN
  CREATE OPERATOR & (LEFTARG = text, RIGHTARG = integer, FUNCTION = g7_textcat);
EXCEPTION WHEN duplicate_function THEN NULL; END $$;
-- GBasic: the SQL Server / Access functions that the given SQL calls.
CREATE OR REPLACE FUNCTION iif(c boolean, a anyelement, b anyelement) RETURNS anyelement LANGUAGE sql IMMUTABLE AS 'SELECT CASE WHEN c THEN a ELSE b END';
CREATE OR REPLACE FUNCTION iif(c boolean, a text, b text) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT CASE WHEN c THEN a ELSE b END';
CREATE OR REPLACE FUNCTION isnull(a anyelement, b anyelement) RETURNS anyelement LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE(a, b)';
CREATE OR REPLACE FUNCTION cstr(a anyelement) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT a::text';
CREATE OR REPLACE FUNCTION len(a text) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT length(rtrim(a))';
-- GBasic's SQLConverter: the Access functions of its forms (GDateDiff, GDatePart, GFormatDouble).
CREATE OR REPLACE FUNCTION datediff(i text, a timestamp, b timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$
  SELECT CASE lower(i)
    WHEN 'yyyy' THEN date_part('year', b) - date_part('year', a)
    WHEN 'q' THEN (date_part('year', b) - date_part('year', a)) * 4 + date_part('quarter', b) - date_part('quarter', a)
    WHEN 'm' THEN (date_part('year', b) - date_part('year', a)) * 12 + date_part('month', b) - date_part('month', a)
    WHEN 'ww' THEN (date_trunc('week', b)::date - date_trunc('week', a)::date) / 7
    WHEN 'h' THEN date_part('epoch', date_trunc('hour', b) - date_trunc('hour', a)) / 3600
    WHEN 'n' THEN date_part('epoch', date_trunc('minute', b) - date_trunc('minute', a)) / 60
    WHEN 's' THEN date_part('epoch', date_trunc('second', b) - date_trunc('second', a))
    ELSE b::date - a::date END::integer $$;
CREATE OR REPLACE FUNCTION datepart(i text, a timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$
  SELECT CASE lower(i)
    WHEN 'yyyy' THEN date_part('year', a) WHEN 'q' THEN date_part('quarter', a) WHEN 'm' THEN date_part('month', a)
    WHEN 'y' THEN date_part('doy', a) WHEN 'w' THEN date_part('dow', a) + 1 WHEN 'ww' THEN date_part('week', a)
    WHEN 'h' THEN date_part('hour', a) WHEN 'n' THEN date_part('minute', a) WHEN 's' THEN date_part('second', a)
    ELSE date_part('day', a) END::integer $$;
CREATE OR REPLACE FUNCTION vbformat(a numeric, f text) RETURNS text LANGUAGE sql IMMUTABLE AS $$
  SELECT CASE WHEN coalesce(f, '') = '' THEN a::text ELSE to_char(a, 'FM' || translate(f, '#', '9')) END $$;
CREATE OR REPLACE FUNCTION vbformat(a double precision, f text) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT vbformat(a::numeric, f)';
-- T-SQL RTRIM takes a number too (009 builds ids from RTRIM([DataType]) of an integer column).
CREATE OR REPLACE FUNCTION rtrim(a integer) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT a::text';
-- SQL Server bit columns compared with 0/1 (047: TicketItem.IsCanceled = 0).
CREATE OR REPLACE FUNCTION g7_booleq(a boolean, b integer) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT a = (b <> 0)';
DO $$ BEGIN
  CREATE OPERATOR = (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = g7_booleq);
EXCEPTION WHEN duplicate_function THEN NULL; END $$;
-- Access's True/False compared with a 1/0 column (038: BalancingGroup = True).
CREATE OR REPLACE FUNCTION g7_booleq(a smallint, b boolean) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT (a <> 0) = b';
DO $$ BEGIN
  CREATE OPERATOR = (LEFTARG = smallint, RIGHTARG = boolean, FUNCTION = g7_booleq);
EXCEPTION WHEN duplicate_function THEN NULL; END $$;
